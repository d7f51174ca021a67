''' <summary>
''' A start and end time of day that may be unset. NullableTimespanBase and
''' NullableTimespanModelBase implement it, so code can work with either (and tests can supply
''' their own).
''' </summary>
Public Interface INullableTimespanBase
    Property StartTime As TimeSpan?
    Property EndTime As TimeSpan?
End Interface
