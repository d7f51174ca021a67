''' <summary>
''' Stores optional start and end moments as UTC dates for serialization and exposes them as local
''' time-of-day values through StartTime and EndTime. Reading converts the stored value to local
''' time and keeps only hours, minutes and seconds. Writing places the time on today's date from
''' TormevoDate.Today, treated as local, and converts it to UTC. Setting Nothing clears the stored
''' date.
''' </summary>
<Runtime.Serialization.DataContract()>
Public Class NullableTimespanBase
    Implements INullableTimespanBase   'this is use to enable Unit Testing

    Private m_StartUTCTime As Date?
    Private m_EndUTCTime As Date?

#Region "Model Properties"

    <Runtime.Serialization.DataMember()>
    Public Property StartUTCTime As Date?
        Get
            Return m_StartUTCTime
        End Get
        Set(value As Date?)
            m_StartUTCTime = value
        End Set
    End Property

    <Runtime.Serialization.DataMember()>
    Public Property EndUTCTime As Date?
        Get
            Return m_EndUTCTime
        End Get
        Set(value As Date?)
            m_EndUTCTime = value
        End Set
    End Property

#End Region 'Model Properties

#Region "Virtual Properties"

    Public Overridable Property StartTime As TimeSpan? Implements INullableTimespanBase.StartTime
        Get
            If Me.StartUTCTime.HasValue Then
                Dim LocalStartTime As DateTime = Me.StartUTCTime.Value.ToLocalTime
                ' The date and fractional seconds are dropped. For example, a stored 14:30:15.7
                ' UTC read in a UTC+2 zone gives 16:30:15.
                Return New TimeSpan(DatePart(DateInterval.Hour, LocalStartTime), DatePart(DateInterval.Minute, LocalStartTime), DatePart(DateInterval.Second, LocalStartTime))
            Else
                Return Nothing
            End If
        End Get
        Set(value As TimeSpan?)
            If value.HasValue Then
                ' Marking the base date Local makes ToUniversalTime shift by the local offset, so
                ' 09:00 set in UTC+2 stores today at 07:00 UTC. Tagging the result Utc lets the
                ' getter convert it back. A span beyond 24 hours rolls into later days.
                Dim LocalDateTime As Date = Date.SpecifyKind(TormevoDate.Today, DateTimeKind.Local).Add(value.Value)
                Me.StartUTCTime = Date.SpecifyKind(LocalDateTime.ToUniversalTime, DateTimeKind.Utc)
            Else
                Me.StartUTCTime = Nothing
            End If
        End Set
    End Property

    Public Overridable Property EndTime As TimeSpan? Implements INullableTimespanBase.EndTime
        Get
            If Me.EndUTCTime.HasValue Then
                Dim LocalEndTime As DateTime = Me.EndUTCTime.Value.ToLocalTime
                Return New TimeSpan(DatePart(DateInterval.Hour, LocalEndTime), DatePart(DateInterval.Minute, LocalEndTime), DatePart(DateInterval.Second, LocalEndTime))
            Else
                Return Nothing
            End If
        End Get
        Set(value As TimeSpan?)
            If value.HasValue Then
                Dim LocalDateTime As Date = Date.SpecifyKind(TormevoDate.Today, DateTimeKind.Local).Add(value.Value)
                Me.EndUTCTime = Date.SpecifyKind(LocalDateTime.ToUniversalTime, DateTimeKind.Utc)
            Else
                Me.EndUTCTime = Nothing
            End If
        End Set
    End Property

#End Region 'Virtual Properties

End Class
