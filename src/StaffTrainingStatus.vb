Imports Tormevo.Framework.Attributes
''' <summary>
''' These are ids for staff training status in training table.
''' </summary>
Public Module OperationsModule
    Public Enum StaffTrainingStatus
        <StringEnumValue("Pending")> Pending = 1
        <StringEnumValue("Waived")> Waived = 2
        <StringEnumValue("ScheduledClass")> ScheduledClass = 3
        <StringEnumValue("Missed")> Missed = 4
        <StringEnumValue("Completed")> Completed = 5
        ''' <summary>
        ''' MissedScheduledClass, 6, is separate from Missed, so a check for Missed alone will not
        ''' match it.
        ''' </summary>
        <StringEnumValue("MissedScheduledClass")> MissedScheduledClass = 6
    End Enum

End Module
