''' <summary>Keeping and reading calendar data through the appointment data service.</summary>
Public Class SchedulingTests

    ''' <summary>
    ''' Puts the given objects into the in-memory data service so the AppointmentModule calls below
    ''' can read them back. Each test uses its own 96xx clinic ID so that its Single lookups match
    ''' only its own records.
    ''' </summary>
    Private Shared Sub Keep(ParamArray items As Object())
        Global.DataServices.InMemoryDataService.Keep(items)
    End Sub

    <Fact>
    Public Sub FoundDaysLinkTheirSlotsAndAssetsBackToTheDay()
        Dim day As New MasterCalendarDay With {.ClinicID = 9601, .CalendarDate = TormevoDate.Today.Date.AddDays(20)}
        Dim slot As New MasterCalendarSlot With {.StartTime = New TimeSpan(8, 0, 0), .EndTime = New TimeSpan(9, 0, 0)}
        Dim asset As New MasterCalendarDayAsset With {.StartTime = New TimeSpan(8, 0, 0), .EndTime = New TimeSpan(9, 0, 0)}
        day.MasterCalendarSlots.Add(slot)
        day.MasterCalendarDayAssets.Add(asset)
        Keep(day)
        ' Single with the clinic filter throws unless exactly one day for clinic 9601 comes back,
        ' so a second kept day for this clinic would break the test.
        Dim found = AppointmentModule.GetDefaultAppointmentData(New AppointmentSearchCriteriaBase With {.ClinicID = 9601}).Single(Function(d) d.ClinicID = 9601)
        ' Same, not Equal: the search must hand back the very instance that was kept, not a copy.
        Assert.Same(day, found)
        ' The slot and asset were only added to the day's collections, yet each now points back to
        ' the day, so adding to those collections sets the back-reference.
        Assert.Same(day, slot.MasterCalendarDay)
        Assert.Same(day, asset.MasterCalendarDay)
    End Sub

    <Fact>
    Public Sub BookedAppointmentsAreKeptAndFoundByID()
        Keep(New StateAgency With {.StateID = 9})
        Dim appt As New Appointment With {.ClinicID = 9602, .ScheduledDate = TormevoDate.Today.Date.AddDays(3), .AppointmentTypeID = 1}
        AppointmentModule.AddOrUpdateAppointments(New List(Of Appointment) From {appt})
        ' The appointment object passed in gets its new nonzero ID written onto it by the save.
        Assert.NotEqual(0, appt.ID)
        Assert.Same(appt, AppointmentModule.GetAppointmentByID(appt.ID))
    End Sub

    <Fact>
    Public Sub ASavedStaffEventTakesItsIDAndIsFoundByIt()
        Dim ev As New StaffEvent With {.ClinicID = 9603, .ScheduledDate = TormevoDate.Today.Date.AddDays(4)}
        ' AddOrUpdateStaffEvent both returns the new ID and stores it on the event itself, as the
        ' next two asserts check.
        Dim id = ev.AddOrUpdateStaffEvent()
        Assert.NotEqual(0, id)
        Assert.Equal(id, ev.ID)
        Assert.Same(ev, AppointmentModule.GetStaffEventByID(id))
    End Sub

    <Fact>
    Public Sub ATelehealthRequestShowsItsRequestedTimeFrame()
        Keep(New ctApptRequestedTimeFrame With {.ID = 9604, .Description = "Mornings next week"})
        Dim r As New TelehealthApptRequest With {.ctApptRequestedTimeFrameID = 9604}
        ' AppointmentTimeFrame is the Description of the kept time-frame record whose ID matches
        ' ctApptRequestedTimeFrameID.
        Assert.Equal("Mornings next week", r.AppointmentTimeFrame)
        ' With no individual set, IndividualName reads as an empty string rather than Nothing.
        Assert.Equal(String.Empty, r.IndividualName)
    End Sub

    <Fact>
    Public Sub AMasterCalendarSlotIsSavedAndFoundByID()
        Dim slot As New MasterCalendarSlot With {.StartTime = New TimeSpan(13, 0, 0), .EndTime = New TimeSpan(14, 0, 0), .MasterCalendarDayID = 9605}
        ' The call takes the slot and a day and returns True when the slot is saved; the slot then
        ' carries its new ID.
        Assert.True(AppointmentModule.AddOrUpdateMasterCalendarSlot(slot, New MasterCalendarDay With {.ClinicID = 9605}))
        Assert.NotEqual(0, slot.ID)
        Assert.Same(slot, AppointmentModule.GetMasterCalendarSlotByID(slot.ID))
    End Sub

    ' A batch whose appointments each name a staff member searches by the first one's, as it does for clinic and language
    <Fact>
    Public Sub ABatchWithSeveralStaffedAppointmentsSearchesByTheFirstOnesStaff()
        Dim d1 = TormevoDate.Today.Date.AddDays(9)
        Dim a1 As New Appointment With {.ClinicID = 9606, .ScheduledDate = d1, .AppointmentTypeID = 4, .WICStaffID = 7}
        Dim a2 As New Appointment With {.ClinicID = 9606, .ScheduledDate = d1, .AppointmentTypeID = 5, .WICStaffID = 8}
        ' Both appointments share clinic and date but name staff 7 and 8; the criteria carry 7,
        ' the staff ID of the first in the list.
        Assert.Equal(7, AppointmentModule.GetAppointmentAvailabilitySearchCriteria(New List(Of Appointment) From {a1, a2}).WICStaffID)
    End Sub

End Class
