Imports System.Globalization
Imports System.Threading

''' <summary>The monthly rule of AutomatedProcessingTask.IsScheduled.</summary>
Public Class MonthlyScheduleTests

    Private Shared Function Monthly(dayOfMonth As Integer, lastRun As Date) As AutomatedProcessingTask
        Return New AutomatedProcessingTask With {.StartTime = TimeSpan.Zero, .EndTime = New TimeSpan(23, 59, 59),
            .IsOnlyExecuteOnceAMonth = True, .DayOfMonth = dayOfMonth, .LastExecutionDate = lastRun}
    End Function

    ' The day of the month is that of the time asked about, as the window and the month are
    <Fact>
    Public Sub AMonthlyTaskIsDueOnItsDayOfTheMonthAskedAbout()
        Dim day = If(Date.Today.Day = 15, 16, 15)
        Dim task = Monthly(day, #3/15/2091#)
        Assert.True(task.IsScheduled(New Date(2091, 4, day, 9, 0, 0)))
        Assert.False(task.IsScheduled(New Date(2091, 4, day + 2, 9, 0, 0)))
    End Sub

    ' Day 31 in a 30-day month runs on the 30th, whatever the culture
    <Fact>
    Public Sub ADayPastTheMonthsEndRunsOnItsLastDayInAnyCulture()
        Dim task = Monthly(31, #3/31/2091#)
        Dim culture = Thread.CurrentThread.CurrentCulture
        Try
            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-GB")
            Assert.True(task.IsScheduled(#4/30/2091 9:00:00 AM#))
            Assert.False(task.IsScheduled(#4/29/2091 9:00:00 AM#))
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

End Class
