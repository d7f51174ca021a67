Imports Tormevo.Framework.AppointmentExport


''' <summary>Availability bits, open access, calendar slots and the ICS export (pure rules).</summary>
Public Class CalendarTests

    ''' <summary>
    ''' Shorthand for a time of day in whole minutes, used for every slot boundary below.
    ''' </summary>
    Private Shared Function T(h As Integer, m As Integer) As TimeSpan
        Return New TimeSpan(h, m, 0)
    End Function

    ''' <summary>
    ''' Turns a string such as "1101" into one byte per quarter-hour block: each '1' becomes 1 and
    ''' every other character becomes 0.
    ''' </summary>
    Private Shared Function Bits(text As String) As Byte()
        Return text.Select(Function(c) CByte(If(c = "1"c, 1, 0))).ToArray()
    End Function

    ''' <summary>
    ''' Inverse of Bits for assertions: joins each byte's decimal digit, so a 96-byte day becomes a
    ''' 96-character string.
    ''' </summary>
    Private Shared Function Text(values As Byte()) As String
        Return String.Concat(values.Select(Function(b) b.ToString()))
    End Function

    ''' <summary>A slot on a day 40 days ahead (never today), with one appointment type of the given minimum minutes.</summary>
    Private Shared Function Slot(startTime As TimeSpan, endTime As TimeSpan, availability As String, Optional openAccess As String = Nothing, Optional minimumMinutes As Integer = 15, Optional day As MasterCalendarDay = Nothing) As MasterCalendarSlot
        ' Each availability character covers one 15-minute block from StartTime, so an 08:00-10:00
        ' slot needs eight characters.
        Dim s As New MasterCalendarSlot With {.StartTime = startTime, .EndTime = endTime, .AvailabilityBits = Bits(availability)}
        If openAccess IsNot Nothing Then s.OpenAccessBits = Bits(openAccess)
        ' The default day is 40 days ahead, so the rule that reads today's past blocks as booked
        ' (see PastBlocksOfTodayReadAsBooked) never alters these bits; clinic 0 has no open-access
        ' configuration here.
        s.MasterCalendarDay = If(day, New MasterCalendarDay With {.ID = 0, .ClinicID = 0, .CalendarDate = TormevoDate.Today.Date.AddDays(40)})
        s.AppointmentTypes = New List(Of MasterCalendarSlotAppointmentType) From {
            New MasterCalendarSlotAppointmentType With {.AppointmentType = New AppointmentType With {.MinimumTime = minimumMinutes}}}
        Return s
    End Function

    ''' <summary>Puts an open-access clinic configuration in the cache, as the clinic's configuration lookup finds it.</summary>
    Private Shared Sub OpenAccessClinic(clinicID As Integer, windowDays As Integer)
        ' The configuration is cached with both ID and ClinicID set to the clinic.
        ' OpenAccessWindowNumberOfDays is how many days from today count as inside the window (see
        ' ADayIsInsideTheOpenAccessWindowFromTodayToNDaysAhead).
        Cache.Add(New ClinicConfiguration With {.ID = clinicID, .ClinicID = clinicID, .IsOpenAccessOperation = True, .OpenAccessWindowNumberOfDays = windowDays})
    End Sub


    <Fact>
    Public Sub TimeRangesBecomeFifteenMinuteIndexesFromMidnight()
        ' The block index is minutes since midnight divided by 15: 08:00 is 480 / 15 = 32, and
        ' 08:00-09:00 covers 32 to 35 with the end block excluded. A reversed range yields an
        ' empty list.
        Assert.Equal(New List(Of Integer) From {32, 33, 34, 35}, AppointmentModule.GetAvailabilityOrOpenAccessBitsIndex(T(8, 0), T(9, 0)))
        Assert.Empty(AppointmentModule.GetAvailabilityOrOpenAccessBitsIndex(T(9, 0), T(8, 0)))
        ' Index 10 maps back to 10 x 15 = 150 minutes, which is the 02:30 to 02:45 block.
        Dim slot10 = AppointmentModule.GetTimeSlotValueForAvailabilityOrOpenAccessBitIndex(10)
        Assert.Equal(T(2, 30), slot10.StartTime)
        Assert.Equal(T(2, 45), slot10.EndTime)
        ' Four hours of quarter-hour blocks gives 4 x 4 = 16 set bits.
        Assert.Equal(16, AppointmentModule.ConvertTimeSpanToAvailabilityBits(T(8, 0), T(12, 0)).Count(Function(b) b = 1))
    End Sub

    <Fact>
    Public Sub MarkingOpenAccessInsideADaySetsAndClearsOnlyThoseBits()
        ' 96 bytes (indexes 0 to 95) make one whole day of 15-minute blocks. 01:00-01:30 sets
        ' indexes 4 and 5 and nothing else.
        Dim day(95) As Byte
        AppointmentModule.MarkTimeSpanAsOpenAccess(day, T(1, 0), T(1, 30))
        Assert.Equal("000011", Text(day).Substring(0, 6))
        Assert.Equal(2, day.Count(Function(b) b = 1))
        ' Clearing 01:15-01:30 clears index 5 only and leaves index 4 set.
        AppointmentModule.MarkTimeSpanAsNonOpenAccess(day, T(1, 15), T(1, 30))
        Assert.Equal("000010", Text(day).Substring(0, 6))
    End Sub

    <Fact>
    Public Sub OpenAccessByCountIsReservedAtTheEndOfTheWindow()
        ' A count of 3 with a 30-minute length reserves 3 x 30 = 90 minutes, which is 6 blocks set
        ' at the end of the 16-block window. A count of 0 returns Nothing rather than an all-zero
        ' array.
        Dim result = AppointmentModule.GetOpenAccessBits(3, T(0, 30), New Byte(15) {})
        Assert.Equal("0000000000111111", Text(result))
        Assert.Null(AppointmentModule.GetOpenAccessBits(0, T(0, 30), New Byte(15) {}))
    End Sub

    <Theory>
    <InlineData(30, "0000000000011111")>
    <InlineData(5, "0000000000000001")>
    Public Sub OpenAccessByPercentageRoundsToWholeFrames(percent As Integer, expected As String)
        ' frame = max(incremental 20, minimum 15) = 20 min; 30% of 240 = 72 = 3 frames + 12 (>= 10) -> 4 frames = 80 min -> 5 bits;
        ' 5% of 240 = 12 < one frame -> one frame of 20 min -> 1 bit
        Dim types As New List(Of AppointmentType) From {New AppointmentType With {.IncreamentalDuration = 20, .MinimumTime = 15}, New AppointmentType With {.IncreamentalDuration = 10, .MinimumTime = 10}}
        ' The 08:00-12:00 window is 16 blocks, and as in the count case the open-access blocks are
        ' set at its end.
        Assert.Equal(expected, Text(AppointmentModule.GetOpenAccessBits(percent, T(8, 0), T(12, 0), types)))
    End Sub

    <Fact>
    Public Sub RescheduleSearchLooksFromTodayToTheDayBeforeTheLatestAppointment()
        ' a1 is 9 days ahead and a2 is 12 days ahead at 10:00. The search starts today and ends
        ' the day before the latest appointment (d1 + 2). It keeps staff 7 from a1 and gives one
        ' type filter per appointment, in order.
        Dim d1 = TormevoDate.Today.Date.AddDays(9)
        Dim a1 As New Appointment With {.ClinicID = 9301, .ScheduledDate = d1, .AppointmentTypeID = 4, .WICStaffID = 7, .LanguageSpokenID = 2}
        Dim a2 As New Appointment With {.ClinicID = 9301, .ScheduledDate = d1.AddDays(3).AddHours(10), .AppointmentTypeID = 5}
        Dim c = AppointmentModule.GetAppointmentAvailabilitySearchCriteria(New List(Of Appointment) From {a1, a2})
        Assert.Equal(9301, c.ClinicID)
        Assert.Equal(TormevoDate.Today.Date, c.StartDate)
        Assert.Equal(d1.AddDays(2), c.EndDate)
        Assert.Equal(7, c.WICStaffID)
        Assert.Equal(New Integer() {4, 5}, c.AppointmentTypeSearchFilters.Select(Function(f) f.AppointmentTypeID).ToArray())
        ' With a single appointment the search ends the day before it, d1 - 1, with one type
        ' filter.
        Dim one = AppointmentModule.GetAppointmentAvailabilitySearchCriteria(a1)
        Assert.Equal(d1.AddDays(-1), one.EndDate)
        Assert.Single(one.AppointmentTypeSearchFilters)
    End Sub

    <Theory>
    <InlineData(1, 0, 10)>
    <InlineData(4, 0, 10)>
    <InlineData(2, 0, 10)>
    <InlineData(5, 0, 20)>
    <InlineData(5, 2, 10)>
    Public Sub CertificationWaitIsTenDaysForPregnantInfantBreastfeedingOrMigrantsElseTwenty(category As Integer, migrant As Integer, days As Integer)
        ' Categories 1, 2 and 4 give 10 days. Category 5 gives 20 days, unless the migrant value
        ' is 2, which drops it to 10.
        Assert.Equal(days, AppointmentModule.GetDaysRemaining(category, migrant))
    End Sub

    <Fact>
    Public Sub TimePreferencesAreAnyMorningAfternoonThenHoursSixToNine()
        ' There are 19 entries: Any, Morning and Afternoon, then one per hour from 06:00 AM to
        ' 09:00 PM (16 hours). Afternoon starts one second after noon, and an hour entry runs from
        ' its hour to 21:00.
        Dim list = AppointmentModule.GetListOfTimePreference()
        Assert.Equal(19, list.Count)
        Assert.Equal({"Any", "Morning", "Afternoon", "06:00 AM"}, list.Take(4).Select(Function(p) p.Name).ToArray())
        Assert.Equal(New TimeSpan(12, 0, 1), list(2).TimeValue.StartTime)
        Assert.Equal("09:00 PM", list(18).Name)
        Assert.Equal(T(21, 0), list(18).TimeValue.StartTime)
        Assert.Equal(T(21, 0), list(3).TimeValue.EndTime)
    End Sub

    <Fact>
    Public Sub AWindowIsAvailableOnlyInsideTheSlotAndOnFreeBlocks()
        ' Eight ones cover 08:00-10:00. A window that starts at 07:45 lies partly outside the slot
        ' and is refused, even though the part inside is free.
        Dim s = Slot(T(8, 0), T(10, 0), "11111111")
        Assert.True(s.IsAvailable(T(8, 30), T(9, 0)))
        Assert.False(s.IsAvailable(T(7, 45), T(8, 15)))
        ' 08:30 is two blocks after 08:00, so marking 08:30-08:45 clears index 2. Marking it
        ' available sets it again and frees the window.
        s.MarkTimeSpanAsNotAvailable(T(8, 30), T(8, 45))
        Assert.Equal("11011111", Text(s.AvailabilityBits))
        Assert.False(s.IsAvailable(T(8, 30), T(9, 0)))
        s.MarkTimeSpanAsAvailable(T(8, 30), T(8, 45))
        Assert.True(s.IsAvailable(T(8, 30), T(9, 0)))
    End Sub

    <Fact>
    Public Sub AWindowOffTheQuarterHourIsRejected()
        Dim s = Slot(T(8, 0), T(10, 0), "11111111")
        ' 09:10 is not on a quarter hour, so the check throws instead of rounding.
        Assert.Throws(Of ArgumentException)(Function() s.IsAvailable(T(9, 10), T(9, 30)))
    End Sub

    <Fact>
    Public Sub AWindowOverOpenAccessMustLeaveRoomForEveryOpenAccessBlock()
        ' outside the clinic's 1-day open-access window, so the last half hour is held for walk-ins
        OpenAccessClinic(9302, 1)
        ' Ten days ahead is outside the clinic's 1-day window, so the open-access bits "0011" hold
        ' 08:30-09:00 for walk-ins.
        Dim day As New MasterCalendarDay With {.ClinicID = 9302, .CalendarDate = TormevoDate.Today.Date.AddDays(10)}
        Dim s = Slot(T(8, 0), T(9, 0), "1111", "0011", day:=day)
        ' booking 08:15-09:00 leaves only 08:00-08:15 free, one block for two open-access blocks
        Assert.False(s.IsAvailable(T(8, 15), T(9, 0)))
        ' booking 08:30-08:45 leaves 08:00-08:30 free, room for both
        Assert.True(s.IsAvailable(T(8, 30), T(8, 45)))
    End Sub

    <Fact>
    Public Sub PastBlocksOfTodayReadAsBooked()
        ' On today's date the blocks before the current time read as booked, so the single
        ' 00:00-00:15 block turns to 0. The availability check is asserted only once the clock is
        ' past midnight.
        Dim today As New MasterCalendarDay With {.CalendarDate = TormevoDate.Today.Date}
        Dim s = Slot(T(0, 0), T(0, 15), "1", day:=today)
        If TormevoDateTime.Now.TimeOfDay > TimeSpan.Zero Then Assert.False(s.IsAvailable(T(0, 0), T(0, 15)))
        Assert.Equal("0", Text(s.AvailabilityBits))
    End Sub

    <Fact>
    Public Sub FreeTimesAreTheFreeRunsThatHoldTheDuration()
        ' Bits 11110011 give the free runs 08:00-09:00 and 09:30-10:00. A 45-minute need fits only
        ' the first run, and the first 30-minute fit is 08:00-08:30. A 75-minute need fits
        ' nowhere, so the slot is completely booked and the first-time lookup returns Nothing.
        Dim s = Slot(T(8, 0), T(10, 0), "11110011")
        Dim any = s.GetAvailableTimes()
        Assert.Equal({T(8, 0), T(9, 30)}, any.Select(Function(x) x.StartTime).ToArray())
        Assert.Equal({T(9, 0), T(10, 0)}, any.Select(Function(x) x.EndTime).ToArray())
        Dim full = s.GetAvailableTimesWithFullLength(T(0, 45))
        Assert.Single(full)
        Assert.Equal(T(9, 0), full(0).EndTime)
        Dim first = s.GetFirstAvailableTime(T(0, 30))
        Assert.Equal(T(8, 0), first.StartTime)
        Assert.Equal(T(8, 30), first.EndTime)
        Assert.True(s.IsCompletelyBooked(T(1, 15)))
        Assert.Null(s.GetFirstAvailableTime(T(1, 15)))
        ' Given a length, GetAvailableTimes cuts each run into consecutive pieces of that length:
        ' 08:00 and 08:30 from the first run, 09:30 from the second.
        Dim back = s.GetAvailableTimes(T(0, 30))
        Assert.Equal({T(8, 0), T(8, 30), T(9, 30)}, back.Select(Function(x) x.StartTime).ToArray())
    End Sub

    <Fact>
    Public Sub OpenAccessTimesAreTheWalkInRuns()
        OpenAccessClinic(9303, 1)
        Dim day As New MasterCalendarDay With {.ClinicID = 9303, .CalendarDate = TormevoDate.Today.Date.AddDays(12)}
        ' Twelve days ahead is outside the 1-day window, so the two open-access blocks 09:30-10:00
        ' come back as one run. They are also cleared from the availability computed after open
        ' access.
        Dim s = Slot(T(8, 0), T(10, 0), "11111111", "00000011", day:=day)
        Dim oa = s.GetOpenAccessTimes(T(0, 15))
        Assert.Single(oa)
        Assert.Equal(T(9, 30), oa(0).StartTime)
        Assert.Equal(T(10, 0), oa(0).EndTime)
        Assert.Equal("11111100", Text(s.GetAvailabilityBitsAfterOpenAcess()))
    End Sub

    <Fact>
    Public Sub OpenAccessLeavesTheSlotsOwnAvailabilityBitsAsTheyWere()
        OpenAccessClinic(9303, 1)
        Dim day As New MasterCalendarDay With {.ClinicID = 9303, .CalendarDate = TormevoDate.Today.Date.AddDays(12)}
        Dim s = Slot(T(8, 0), T(10, 0), "11111111", "00000011", day:=day)
        ' The after-open-access bits come back as a separate array, and the slot's stored bits
        ' stay all ones.
        Assert.Equal("11111100", Text(s.GetAvailabilityBitsAfterOpenAcess()))
        Assert.Equal("11111111", Text(s.AvailabilityBits))
    End Sub

    <Fact>
    Public Sub AnAssetIsAvailableOnlyOnItsFreeBlocksOfTheDay()
        ' The asset's blocks are 1101 for 08:00-09:00. 08:15-08:45 touches the booked 08:30 block,
        ' 07:45 starts before the asset, and 08:05 is off the quarter hour and throws.
        Dim a As New MasterCalendarDayAsset With {.StartTime = T(8, 0), .EndTime = T(9, 0), .AvailabilityBits = Bits("1101"),
            .MasterCalendarDay = New MasterCalendarDay With {.CalendarDate = TormevoDate.Today.Date.AddDays(30)}}
        Assert.True(a.IsAvailable(T(8, 0), T(8, 30)))
        Assert.False(a.IsAvailable(T(8, 15), T(8, 45)))
        Assert.False(a.IsAvailable(T(7, 45), T(8, 15)))
        Assert.Throws(Of ArgumentException)(Function() a.IsAvailable(T(8, 5), T(8, 30)))
    End Sub

    <Fact>
    Public Sub ADayIsInsideTheOpenAccessWindowFromTodayToNDaysAhead()
        OpenAccessClinic(9304, 3)
        ' With a 3-day window, today + 3 is inside, while today + 4 and yesterday are both
        ' outside.
        Dim inside As New MasterCalendarDay With {.ClinicID = 9304, .CalendarDate = TormevoDate.Today.Date.AddDays(3)}
        Dim beyond As New MasterCalendarDay With {.ClinicID = 9304, .CalendarDate = TormevoDate.Today.Date.AddDays(4)}
        Dim past As New MasterCalendarDay With {.ClinicID = 9304, .CalendarDate = TormevoDate.Today.Date.AddDays(-1)}
        Assert.True(inside.IsWithinOpenAccessWindow())
        Assert.False(beyond.IsWithinOpenAccessWindow())
        Assert.False(past.IsWithinOpenAccessWindow())
    End Sub

    <Fact>
    Public Sub ClassCapacityHoldsBackOpenAccessSeatsOutsideTheWindow()
        OpenAccessClinic(9305, 3)
        ' Inside the window (2 days ahead) both capacities stay at 12 and 15. Outside it (10 days
        ' ahead) the 4 open-access seats are held back: 12 - 4 = 8 and 15 - 4 = 11.
        Dim near As New NutritionEducationClass With {.ClinicID = 9305, .ScheduledDate = TormevoDate.Today.Date.AddDays(2), .Capacity = 12, .MaximumCapacity = 15, .OpenAccessSlots = 4}
        Dim far As New NutritionEducationClass With {.ClinicID = 9305, .ScheduledDate = TormevoDate.Today.Date.AddDays(10), .Capacity = 12, .MaximumCapacity = 15, .OpenAccessSlots = 4}
        Assert.Equal(12, near.ActualCapacity)
        Assert.Equal(15, near.ActualMaxCapacity)
        Assert.Equal(8, far.ActualCapacity)
        Assert.Equal(11, far.ActualMaxCapacity)
    End Sub

    <Fact>
    Public Sub ConflictsAreCountedPerKind()
        ' A fresh conflict has no conflicts, and its appointment count is Nothing rather than 0.
        ' Once items are added, each count follows its own list.
        Dim c As New MasterCalendarConflict
        Assert.False(c.HasConflicts)
        Assert.Null(c.AppointmentsCount)
        c.StaffEvents.Add(New StaffEvent)
        c.Appointments.Add(New Appointment)
        c.Appointments.Add(New Appointment)
        Assert.True(c.HasConflicts)
        Assert.Equal(2, c.AppointmentsCount)
        Assert.Equal(1, c.StaffEventsCount)
        ' Times format as 12-hour hh:mm with AM or PM, so 14:15 reads 02:15 PM.
        Dim d As New ConflictDescription With {.ConflictingStartTime = T(9, 30), .ConflictingEndTime = T(14, 15)}
        Assert.Equal("09:30 AM", d.ConflictingStartTimeString)
        Assert.Equal("02:15 PM", d.ConflictingEndTimeString)
    End Sub

    <Fact>
    Public Sub RescheduledTimesReadAsFromToText()
        ' When no old times are set, the old text is empty rather than a bare " To ".
        Dim r As New RescheduleParticipantAppointmentDetail With {.NewScheduledStartTimeValue = T(13, 0), .NewScheduledEndTimeValue = T(13, 30)}
        Assert.Equal("01:00 PM To 01:30 PM", r.NewScheduledTime)
        Assert.Equal(String.Empty, r.OldScheduledTime)
    End Sub

    <Fact>
    Public Sub AnAppointmentExportsAsAnICalendarEventWithAttendeesAndAlarm()
        ' The Chair role becomes ROLE=CHAIR and a required participant becomes REQ-PARTICIPANT.
        ' ReminderBeforeTime 30 becomes an alarm trigger of -PT30M, thirty minutes before the
        ' start.
        Dim appt As New AppointmentICSExport With {
            .StartDate = New Date(2027, 3, 5, 0, 0, 0, DateTimeKind.Local), .StartTime = T(9, 0), .EndTime = T(9, 30),
            .Subject = "WIC visit, room 2", .Location = "Clinic 9306", .ReminderBeforeTime = 30,
            .Attendees = New List(Of AppointmentAttendee) From {New AppointmentAttendee With {.Name = "Ann Lee", .MailId = "ann@example.org", .Role = AppointmentAttendeeRole.RequiredParticipant}},
            .Organizer = New AppointmentAttendee With {.Name = "Staff", .MailId = "staff@example.org", .Role = AppointmentAttendeeRole.Chair}}
        ' The output is split on CRLF and ends with one, so the last element is empty and
        ' END:VCALENDAR is second from last.
        Dim ics = AppointmentICSExport.GetCalanderEvent(appt).ToString()
        Dim lines = ics.Split({vbCrLf}, StringSplitOptions.None)
        Assert.Equal("BEGIN:VCALENDAR", lines(0))
        Assert.Contains("VERSION:2.0", lines)
        Assert.Contains("BEGIN:VEVENT", lines)
        ' The start date plus StartTime is written as a local time with no zone suffix, so 09:00
        ' appears as T090000 and 09:30 as T093000.
        Assert.Contains("DTSTART:20270305T090000", lines)
        Assert.Contains("DTEND:20270305T093000", lines)
        ' The comma in the subject is escaped with a backslash, as iCalendar text values require.
        Assert.Contains("SUMMARY:WIC visit\, room 2", lines)
        Assert.Contains("LOCATION:Clinic 9306", lines)
        Assert.Contains("ATTENDEE;CN=""Ann Lee"";ROLE=REQ-PARTICIPANT:mailto:ann@example.org", lines)
        Assert.Contains("ATTENDEE;CN=""Staff"";ROLE=CHAIR:mailto:staff@example.org", lines)
        Dim alarm = Array.IndexOf(lines, "BEGIN:VALARM")
        Assert.True(alarm > Array.IndexOf(lines, "BEGIN:VEVENT"))
        Assert.Equal("TRIGGER:-PT30M", lines.Skip(alarm).First(Function(l) l.StartsWith("TRIGGER")))
        ' The subject is also written as a DESCRIPTION line.
        Assert.Contains("DESCRIPTION:WIC visit\, room 2", lines)
        Assert.True(Array.IndexOf(lines, "END:VALARM") < Array.IndexOf(lines, "END:VEVENT"))
        Assert.Equal("END:VCALENDAR", lines(lines.Length - 2))
    End Sub

    <Fact>
    Public Sub AnAppointmentWithoutAnEndTimeCannotBeExported()
        ' With no EndTime set, the export throws InvalidOperationException rather than write an
        ' event without an end.
        Dim appt As New AppointmentICSExport With {.StartDate = TormevoDate.Today, .StartTime = T(9, 0), .Subject = "x"}
        Assert.Throws(Of InvalidOperationException)(Function() AppointmentICSExport.GetCalanderEvent(appt))
    End Sub

End Class
