''' <summary>Templates, holidays, appointment types, assets, classes, telehealth portal, pending list, workflow timing.</summary>
Public Class TemplatesTests

    Private Shared Sub Keep(ParamArray items As Object())
        ' Hands the whole ParamArray to the in-memory data service, which assigns IDs to the
        ' objects it keeps.
        Global.DataServices.InMemoryDataService.Keep(items)
    End Sub

    ''' <summary>
    ''' Builds a time of day with zero seconds; for example, T(14, 30) is 14:30:00.
    ''' </summary>
    Private Shared Function T(h As Integer, m As Integer) As TimeSpan
        Return New TimeSpan(h, m, 0)
    End Function

    <Fact>
    Public Sub ASavedSlotTemplateTakesItsIDAndIsFoundByIt()
        Dim template As New AppointmentSlotTemplate With {.ClinicID = 9701, .Name = "F10 mornings"}
        template.TimeSlots = New List(Of AppointmentSlotTemplateTimeSlot) From {New AppointmentSlotTemplateTimeSlot With {.StartTime = T(8, 0), .EndTime = T(9, 0)}}
        ' Saving returns True, sets the ID, makes the template retrievable as the same instance,
        ' and leaves its one slot in place.
        Assert.True(template.AddOrUpdateAppointmentSlotTemplate())
        Assert.NotEqual(0, template.ID)
        Assert.Same(template, AppointmentModule.GetAppointmentSlotTemplate(template.ID))
        Assert.Single(template.TimeSlots)
    End Sub

    <Fact>
    Public Sub ACopiedSlotTemplateOwnsNewTimeSlotsWithTheSameValues()
        ' The source's preset ID 41 shows that CopyValuesTo carries the ID across as well as the
        ' other values.
        Dim source As New AppointmentSlotTemplate With {.ID = 41, .ClinicID = 9702, .Name = "F10 source", .CanBeBookedOnline = True}
        Dim slot As New AppointmentSlotTemplateTimeSlot With {.ID = 7, .StartTime = T(13, 0), .EndTime = T(14, 30), .NumberOfOpenAccessSlots = 2}
        slot.AppointmentTypes.Add(New AppointmentSlotTemplateTimeSlotAppointmentType With {.ID = 3, .AppointmentTypeID = 12, .AppointmentSlotTemplateTimeSlotID = 7})
        source.TimeSlots = New List(Of AppointmentSlotTemplateTimeSlot) From {slot}
        Dim copy As New AppointmentSlotTemplate
        ' CopyValuesTo deep-copies the slots: each copied slot is a new object pointing at the
        ' copy, and its appointment types are new objects too.
        source.CopyValuesTo(copy)
        Assert.Equal(41, copy.ID)
        Assert.Equal("F10 source", copy.Name)
        Assert.True(copy.CanBeBookedOnline)
        Dim copied = copy.TimeSlots.Single()
        Assert.NotSame(slot, copied)
        Assert.Same(copy, copied.AppointmentSlotTemplate)
        ' The source's own slot still points at the source and is not re-parented to the copy.
        Assert.Same(source, slot.AppointmentSlotTemplate)
        Assert.Equal(T(14, 30), copied.EndTime)
        Assert.Equal(2, copied.NumberOfOpenAccessSlots)
        Assert.Equal(12, copied.AppointmentTypes.Single().AppointmentTypeID)
        Assert.NotSame(slot.AppointmentTypes(0), copied.AppointmentTypes(0))
    End Sub

    <Fact>
    Public Sub ASavedAssetTemplateReturnsItsID()
        Dim template As New AssetTemplate With {.ClinicID = 9703, .Name = "F10 assets"}
        ' SaveAssetTemplate returns the new ID and also stores it on the template.
        Dim id = template.SaveAssetTemplate()
        Assert.NotEqual(0, id)
        Assert.Equal(id, template.ID)
        Assert.Same(template, AppointmentModule.GetAssetTemplateByID(id))
    End Sub

    <Fact>
    Public Sub ClinicHolidaysAndTheDefaultWorkingDayAreKeptPerClinic()
        Dim ids As New List(Of Integer)
        Dim h As New Holiday With {.ClinicID = 9704, .Name = "F11 day", .HolidayDate = New Date(2027, 7, 5)}
        ' Holiday IDs are written onto the Holiday objects. The ids list is passed in but not
        ' checked here.
        Assert.True(AppointmentModule.AddOrUpdateClinicHolidays(9704, New List(Of Holiday) From {h}, ids))
        Assert.NotEqual(0, h.ID)
        ' The holiday is found by its clinic and by the year of its HolidayDate, 2027.
        Assert.Contains(h, AppointmentModule.GetClinicHolidaysByYear(9704, 2027))
        Dim day As New ClinicDefaultWorkingDay With {.ClinicID = 9704, .IsWorkingMonday = True, .WeekStartsOn = 1}
        ' Saving returns a non-zero value, and the per-clinic lookup returns this same instance.
        Assert.NotEqual(0, day.AddOrUpdateClinicDefaultWorkingDay())
        Assert.Same(day, AppointmentModule.GetDefaultWorkingDay(9704))
    End Sub

    <Fact>
    Public Sub ASavedAppointmentTypeIsListedForItsClinic()
        Dim type As New AppointmentType With {.ClinicID = 9705, .Name = "F12 recert", .MinimumTime = 30}
        ' AddOrUpdateAppointmentTypes returns the same instance it was called on.
        Dim saved = type.AddOrUpdateAppointmentTypes()
        Assert.Same(type, saved)
        Assert.NotEqual(0, type.ID)
        Assert.Equal({"F12 recert"}, AppointmentType.GetByClinic(9705).Select(Function(a) a.Name).ToArray())
        Dim target As New AppointmentType
        ' Unlike the slot template copy, this copy shares the WIC categories collection itself
        ' rather than duplicating it.
        type.CopyValuesTo(target)
        Assert.Equal(30, target.MinimumTime)
        Assert.Same(type.AppointmentTypeWicCategories, target.AppointmentTypeWicCategories)
    End Sub

    <Fact>
    Public Sub ASavedAssetIsFoundWithoutACurrentClinic()
        Dim asset As New Asset With {.ClinicID = 9706, .Name = "F13 scale"}
        ' SaveAssetDetails returns the new ID, and both the all-assets list and lookup by ID find
        ' the instance.
        Dim id = asset.SaveAssetDetails()
        Assert.NotEqual(0, id)
        Assert.Contains(asset, Asset.GetAllAssets())
        Assert.Same(asset, AppointmentModule.GetAsset(id))
    End Sub

    <Fact>
    Public Sub AClassAttendeeLoadsItsPersonByID()
        ' The person is kept first so that it has an ID for the attendee to point to.
        Dim person As New Woman With {.FirstName = "F18", .LastName = "Attendee"}
        Keep(person)
        Dim cls As New NutritionEducationClass With {.ClinicID = 9707, .Capacity = 10}
        Keep(cls)
        ' The class is fetched by an instance method, and it returns the kept instance itself.
        Assert.Same(cls, cls.GetNutritionEducationClass(cls.ID))
        Dim attendee As New NutritionEducationClassAttendee With {.NutritionEducationClassID = cls.ID, .IndividualID = person.ID}
        ' Saving the attendee list returns True and assigns each attendee an ID. Individual then
        ' resolves IndividualID to the kept Woman, while a fresh attendee gives Nothing.
        Assert.True(NutritionEducationClass.SaveOrUpdateNutritionEducationClassAttendee(New List(Of NutritionEducationClassAttendee) From {attendee}))
        Assert.NotEqual(0, attendee.ID)
        Assert.Same(person, attendee.Individual)
        Assert.Null(New NutritionEducationClassAttendee().Individual)
    End Sub

    <Fact>
    Public Sub ClassTopicsAreTheTopicsTaughtInGroups()
        ' The group topic has methods 1 and 3; the one-to-one topic has only method 1.
        Dim group As New NutritionEducationTopic With {.Description = "F16 group topic", .NutritionEducationTopicMethods = New List(Of NutritionEducationTopicMethod) From {New NutritionEducationTopicMethod With {.MethodID = 1}, New NutritionEducationTopicMethod With {.MethodID = 3}}}
        Dim oneToOne As New NutritionEducationTopic With {.Description = "F16 one-to-one topic", .NutritionEducationTopicMethods = New List(Of NutritionEducationTopicMethod) From {New NutritionEducationTopicMethod With {.MethodID = 1}}}
        Keep(group, oneToOne)
        ' The cached topic list is cleared before the call so that the newly kept topics are read,
        ' and cleared again in Finally so that other tests do not see a list holding them.
        Cache.RemoveList(GetType(NutritionEducationTopic), 0)
        Try
            ' Filtering on "F16" keeps topics from other tests from breaking Single; only the
            ' topic with method 3 comes back.
            Dim topics = AppointmentModule.GetNutritionEducationTopicsByClassType().Where(Function(x) x.Description.StartsWith("F16")).ToList()
            Assert.Same(group, topics.Single())
        Finally
            Cache.RemoveList(GetType(NutritionEducationTopic), 0)
        End Try
    End Sub

    <Fact>
    Public Sub ACopiedClassTemplateOwnsNewSlotsAndAssets()
        Dim source As New NutritionEducationClassTemplate With {.ClinicID = 9708, .Name = "F19 classes"}
        Dim slot As New NutritionEducationClassTemplateTimeSlot With {.ID = 5, .StartTime = T(10, 0), .EndTime = T(11, 0), .Capacity = 12, .OpenAccessSlots = 2}
        slot.NutritionEducationClassTemplateTimeSlotAssets.Add(New NutritionEducationClassTemplateTimeSlotAsset With {.ID = 9, .AssetID = 44, .NutritionEducationClassTemplateTimeSlotID = 5})
        source.NutritionEducationClassTemplateTimeSlots = New List(Of NutritionEducationClassTemplateTimeSlot) From {slot}
        ' The template is saved before copying, so the copy can be checked to carry over the
        ' assigned ID.
        Assert.True(source.AddOrUpdateNutritionEducationClassTemplate())
        Assert.NotEqual(0, source.ID)
        Dim copy As New NutritionEducationClassTemplate
        source.CopyValuesTo(copy)
        Assert.Equal(source.ID, copy.ID)
        ' The copied slot and its asset are new objects, but they keep their values (capacity 12,
        ' asset 44), and the slot points at the copy.
        Dim copied = copy.NutritionEducationClassTemplateTimeSlots.Single()
        Assert.NotSame(slot, copied)
        Assert.Same(copy, copied.NutritionEducationClassTemplate)
        Assert.Equal(12, copied.Capacity)
        Dim asset = copied.NutritionEducationClassTemplateTimeSlotAssets.Single()
        Assert.NotSame(slot.NutritionEducationClassTemplateTimeSlotAssets(0), asset)
        Assert.Equal(44, asset.AssetID)
    End Sub

    <Fact>
    Public Sub APortalMessageIsSavedAndListedForItsFamily()
        Dim msg As New TelehealthCommMessage With {.FamilyID = 9709, .Message = "F21 hello", .FromClient = True}
        ' Save returns True, and the message is listed by its FamilyID.
        Assert.True(msg.Save())
        Assert.Equal({"F21 hello"}, TelehealthPortalData.GetTelehealthFamilyCommMessages(9709).Select(Function(m) m.Message).ToArray())
    End Sub

    <Fact>
    Public Sub ADocumentResultBecomesACommDocumentWithItsIDsAndName()
        Dim r As New TelehealthDocumentResult With {.TelehealthDocumentID = 77, .TelehealthDocumentContentID = 78, .DocumentName = "F21.pdf", .CreatedByAppUserID = 5, .FilePath = "x"}
        ' The document result's TelehealthDocumentID becomes the comm document's ID; FamilyID is
        ' left at 0 because the result carries none.
        Dim d = r.ToTelehealthCommDocument()
        Assert.Equal(77, d.ID)
        Assert.Equal(78, d.TelehealthDocumentContentID)
        Assert.Equal("F21.pdf", d.DocumentName)
        Assert.Equal(5, d.CreatedByAppUserID)
        Assert.Equal(0, d.FamilyID)
    End Sub

    <Fact>
    Public Sub APendingListEntryIsAddedListedAndDeleted()
        Dim entry As New PendingList With {.AppointmentID = 9710, .Comments = "F33 wait"}
        ' The entry is passed to its own instance method, and the returned ID is non-zero.
        Dim id = entry.AddOrUpdateToPendingList(entry)
        Assert.NotEqual(0, id)
        Assert.Contains(entry, PendingList.GetPendingList(9710))
        ' Deleting returns True the first time; a second delete of the same entry returns False
        ' because nothing is left to remove.
        Assert.True(PendingList.DeletePendingList(New List(Of PendingList) From {entry}))
        Assert.DoesNotContain(entry, PendingList.GetPendingList(9710))
        Assert.False(PendingList.DeletePendingList(New List(Of PendingList) From {entry}))
    End Sub

    <Fact>
    Public Sub AVisitStepIsRecordedWithItsTimes()
        Dim start = New Date(2027, 2, 1, 9, 0, 0)
        Dim w As New WorkflowTiming
        ' By position, the fourth argument is the AppointmentID, the seventh is the
        ' NavPageEndDateTime, the eighth is the FunctionExecutionCount and the tenth is the
        ' ServiceTime, as the read-back shows.
        Assert.True(w.AddOrUpdateFamilyWorkFlow(9711, 12, 9712, 9713, 4, start, start.AddMinutes(12), 2, 8, 7.5))
        Dim found = w.GetFamilyWorkFlowByAppointmentID(9713).Single()
        ' Lookup by appointment returns the very object that recorded the step.
        Assert.Same(w, found)
        Assert.Equal(9713, found.AppointmentID)
        Assert.Equal(start.AddMinutes(12), found.NavPageEndDateTime)
        Assert.Equal(7.5, found.ServiceTime)
        Assert.Equal(2, found.FunctionExecutionCount)
    End Sub

    <Fact>
    Public Sub AClinicsAppointmentSummaryIsReadForTheClinic()
        ' The summary is kept directly, so GetByClinicID with today's date returns the stored
        ' counts.
        Keep(New ClinicAppointmentSummary With {.ClinicID = 9714, .Appointments = 6, .CheckedIn = 2, .InProgress = 1, .Completed = 3})
        Dim s = ClinicAppointmentSummary.GetByClinicID(9714, TormevoDate.Today)
        Assert.Equal(6, s.Appointments)
        Assert.Equal(3, s.Completed)
    End Sub

End Class
