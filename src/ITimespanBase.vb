''' <summary>
''' A start and end time of day. TimespanBase and TimespanModelBase implement it, so code can
''' work with either (and tests can supply their own).
''' </summary>
Public Interface ITimespanBase
    Property StartTime As TimeSpan
    Property EndTime As TimeSpan
End Interface
