Imports Tormevo.Utilities

''' <summary>
''' Keeps each start/end time as a full UTC Date, while the StartTime and EndTime members read and
''' write only the local time of day.
''' </summary>
<Serializable()>
<Runtime.Serialization.DataContractAttribute()> _
Public Class TimespanBase
    Implements ITimespanBase

    Private m_StartUTCTime As Date
    Private m_EndUTCTime As Date
    Private m_StartTime As TimeSpan
    Private m_EndTime As TimeSpan

    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property StartUTCTime() As Date
        Get
            Return m_StartUTCTime
        End Get
        Set(value As Date)
            m_StartUTCTime = value
        End Set
    End Property
    <Runtime.Serialization.DataMemberAttribute()> _
    Public Property EndUTCTime() As Date
        Get
            Return m_EndUTCTime
        End Get
        Set(value As Date)
            m_EndUTCTime = value
        End Set
    End Property
    ''' <summary>
    ''' Reading drops the date part of StartUTCTime. Setting replaces the whole stored Date, so any
    ''' earlier date is lost.
    ''' </summary>
    Public Overridable Property StartTime() As TimeSpan Implements ITimespanBase.StartTime
        Get
            Return StartUTCTime.ToLocalTime.TimeOfDay
        End Get
        Set(value As TimeSpan)
            ' The ticks count from 0001-01-01 local. For example, 08:30 set in a UTC-5 zone is
            ' stored as 0001-01-01 13:30 UTC and reads back as 08:30. A time earlier than the UTC
            ' offset of a zone east of UTC counts from 0001-01-02, as it would fall before the
            ' first date. A negative TimeSpan throws here.
            m_StartUTCTime = ToUTCTime(value)
        End Set
    End Property
    Public Overridable Property EndTime() As TimeSpan Implements ITimespanBase.EndTime
        Get
            Return EndUTCTime.ToLocalTime.TimeOfDay
        End Get
        Set(value As TimeSpan)
            m_EndUTCTime = ToUTCTime(value)
        End Set
    End Property

    Private Shared Function ToUTCTime(value As TimeSpan) As Date
        Dim localTime As New DateTime(value.Ticks, Kind:=DateTimeKind.Local)
        If value < TimeZoneInfo.Local.GetUtcOffset(localTime) Then localTime = localTime.AddDays(1)
        Return localTime.ToUniversalTime()
    End Function
End Class
