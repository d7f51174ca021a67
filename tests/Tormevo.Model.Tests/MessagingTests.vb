''' <summary>Appointment templates with an empty status, template data, vendor letters and communications, tasks.</summary>
Public Class MessagingTests

    ''' <summary>
    ''' Forwards all given objects to the in-memory data service in a single call.
    ''' </summary>
    Private Shared Sub Keep(ParamArray items As Object())
        Global.DataServices.InMemoryDataService.Keep(items)
    End Sub

    ''' <summary>
    ''' Filtering by vendor ID keeps each test to its own tasks, since tasks from other tests share
    ''' the same store. Every task test therefore uses a distinct vendor ID.
    ''' </summary>
    Private Shared Function TasksFor(vendorID As Integer) As List(Of WICTask)
        Return WICTask.GetTasksVisibleToUserByID(0).Where(Function(t) t.VendorID = vendorID).ToList()
    End Function

    ' clinic-level appointment template, with a template of no appointment status ahead of the matching one
    <Fact>
    Public Sub ATemplateWithoutAStatusIsSkippedForAnAppointmentEntry()
        ' The communication type must be kept so the queue entry's TemplateEnumID resolves to it.
        Keep(New CommunicationType With {.ID = 9801, .TemplateManagerID = 3})
        Dim noStatus As New CommunicationTemplate With {.CommunicationTypeID = 9801, .ClinicID = 9802, .ctCommunicationDeliveryMethodID = CommunicationDeliveryMethod.E_mail}
        Dim booked As New CommunicationTemplate With {.CommunicationTypeID = 9801, .ClinicID = 9802, .ctCommunicationDeliveryMethodID = CommunicationDeliveryMethod.E_mail, .ctAppointmentStatusID = 4}
        Keep(noStatus, booked)
        Dim q As New CommunicationQueue With {.TemplateEnumID = 9801, .ClinicID = 9802, .AppointmentID = 5, .ctCommunicationTemplateTypeID = 3}
        ' With template type 3, the template with appointment status 4 is expected. The
        ' status-less template kept ahead of it must not be returned.
        Assert.Same(booked, q.GetCommunicationTemplate(2))
        ' template type 4 asks for status 3: no template has it
        Assert.Null(New CommunicationQueue With {.TemplateEnumID = 9801, .ClinicID = 9802, .AppointmentID = 5, .ctCommunicationTemplateTypeID = 4}.GetCommunicationTemplate(2))
    End Sub

    ' an entry of a family that recorded no preferred method of contact gets the default (Print)
    <Fact>
    Public Sub AFamilyWithoutAPreferredMethodOfContactGetsTheDefault()
        Dim family As New Family
        ' The family is kept before its ID is read, so the queue entry can find it through the
        ' data service.
        Keep(family)
        Assert.Equal(1, New CommunicationQueue With {.FamilyID = family.ID}.GetPreferredMethodOfContact())
    End Sub

    <Theory>
    <InlineData(CommunicationTemplateType.HighRiskRemoval, GetType(HighRiskDataDictionary))>
    <InlineData(CommunicationTemplateType.ViolationWarningLetter, GetType(InvestigationDataDictionary))>
    <InlineData(CommunicationTemplateType.MonitoringVisitFail, GetType(MonitoringVisitDataDictionary))>
    <InlineData(CommunicationTemplateType.PriceSurveyOverpayment, GetType(VendorPriceSurveyOverpaymentDataDictionary))>
    Public Sub EachLetterTypeGetsItsDataDictionary(type As CommunicationTemplateType, expected As Type)
        ' Only the vendor ID and a few values are given. The factory is expected to choose the
        ' dictionary class from the template type alone.
        Dim d = CommunicationDataDictionaryFactory.GetDataDictionary(type, 9803, Nothing, Nothing, 1, Nothing, 2, Nothing, Nothing, Nothing, Nothing, Nothing, 12.5D)
        Assert.IsType(expected, d)
    End Sub

    ''' <summary>
    ''' A minimal concrete subclass lets the tests run the base class's PopulateValues for a vendor.
    ''' </summary>
    Private Class CommonLetter
        Inherits CommonDataDictionary
        Public Sub New(vendorID As Integer)
            MyBase.New(vendorID)
        End Sub
        Protected Overrides Sub PopulateExtendedValues(d As IDictionary(Of String, String))
            ' The marker entry lets the tests confirm that PopulateValues calls this override.
            d("<EXTENDED>") = "last"
        End Sub
    End Class

    <Fact>
    Public Sub AVendorLetterNamesTheVendorItsAddressAndAuthorization()
        Dim v As New Vendor With {.Name = "H4 Market", .FederalTaxId = "12-3456789", .ApplicationIdentifier = 31}
        Keep(v)
        ' The address is set on the kept instance after Keep, so the letter reads it from the same
        ' object. StreetAddress2 is empty and does not appear as a line.
        v.CurrentPhysicalAddress = New Address With {.StreetAddress1 = "12 Main St", .StreetAddress2 = "", .City = "Springfield", .State = New Lookup.State With {.Abbreviation = "IL"}, .ZipCode = "62701"}
        Keep(New VendorAuthorization With {.VendorID = v.ID, .ApplicationDate = New Date(2026, 4, 2), .VendorAuthorizationStatus = New Lookup.VendorAuthorizationStatus With {.ID = 3, .Name = "Applied"}})
        Dim d As New Dictionary(Of String, String)
        Call New CommonLetter(v.ID).PopulateValues(d)
        Assert.Equal("H4 Market", d("<V_NAME>"))
        ' the address keeps its city in capitals
        Assert.Equal("12 Main St" & vbCrLf & "SPRINGFIELD, IL 62701", d("<V_PHY_ADDR>"))
        ' No mailing address is set, and the mailing placeholder is expected to repeat the
        ' physical address.
        Assert.Equal(d("<V_PHY_ADDR>"), d("<V_MAILING_ADDR>"))
        Assert.Equal("SPRINGFIELD", d("<V_LOC_CITY>"))
        Assert.Equal(New Date(2026, 4, 2).ToShortDateString(), d("<V_AUTH_INIT_SDATE>"))
        Assert.Equal("Applied", d("<V_STATUS>"))
        ' With an authorization present, the risk level reads "Pending"; compare the value
        ' expected without one below.
        Assert.Equal("Pending", d("<V_RISKLEVEL>"))
        Assert.Equal("12-3456789", d("<V_FEIN>"))
        ' The vendor ID placeholder is "A" followed by the application identifier.
        Assert.Equal("A31", d("<V_ID>"))
        ' With no phone, the key is left out entirely rather than set to an empty string.
        Assert.False(d.ContainsKey("<V_PHONE>"))
        Assert.Equal("last", d("<EXTENDED>"))
    End Sub

    ' a vendor with no current authorization and no physical address still gets its letter
    <Fact>
    Public Sub AVendorLetterIsBuiltWithoutAnAuthorizationOrAPhysicalAddress()
        Dim v As New Vendor With {.Name = "H4 Kiosk"}
        Keep(v)
        Dim d As New Dictionary(Of String, String)
        Call New CommonLetter(v.ID).PopulateValues(d)
        Assert.Equal("H4 Kiosk", d("<V_NAME>"))
        ' Without an authorization, the status key is absent. The extended values are still added
        ' afterwards.
        Assert.False(d.ContainsKey("<V_STATUS>"))
        Assert.Equal("4", d("<V_RISKLEVEL>"))
        Assert.Equal("last", d("<EXTENDED>"))
    End Sub

    <Fact>
    Public Sub TheLocalAgencyPhonePlaceholderTakesTheAgencysTelephoneNotItsFax()
        Dim v As New Vendor With {.Name = "H4 Corner"}
        Keep(v)
        ' Telephone and fax are both set with different numbers, so the assertion shows which one
        ' the placeholder uses.
        v.LocalAgency = New LocalAgency With {.LocalAgencyName = "H4 Agency", .Telephone = New LocalAgencyToPhone With {.Phone = New Phone With {.Number = "2175550100"}}, .FaxNumber = New LocalAgencyToPhone With {.Phone = New Phone With {.Number = "2175550199"}}}
        Dim d As New Dictionary(Of String, String)
        Call New CommonLetter(v.ID).PopulateValues(d)
        Assert.Equal("2175550100", d("<V_LA_PHONE>"))
    End Sub

    <Fact>
    Public Sub AnUnknownLetterTypeHasNoDataDictionary()
        ' An undefined template type gives Nothing rather than an exception, even with every
        ' optional argument left as Nothing.
        Assert.Null(CommunicationDataDictionaryFactory.GetDataDictionary(CType(99, CommunicationTemplateType), 9803, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
    End Sub

    <Fact>
    Public Sub ATemplateIsSavedWithItsContentForALanguage()
        Dim type As New CommunicationType With {.Name = "H6 reminders", .TemplateManagerID = 3}
        ' The returned ID is nonzero, and lookup by that ID gives back the same instance.
        Dim typeID = CommunicationType.AddOrUpdateCommunicationType(type)
        Assert.NotEqual(0, typeID)
        Assert.Same(type, CommunicationType.GetCommunicationTypeByID(typeID))
        Dim template As New CommunicationTemplate With {.CommunicationTypeID = typeID, .Subject = "H6 subject"}
        Dim templateID = CommunicationTemplate.AddOrUpdateCommunicationTemplate(template, Nothing)
        ' Saving with no content returns the template's own ID.
        Assert.Equal(template.ID, templateID)
        Dim spanish As New CommunicationTemplateContent With {.CommunicationTemplateID = templateID, .lkLanguageReadID = 2, .Content = "Hola"}
        ' Saving again with content attaches it for its language ID. Content for any other
        ' language ID is not found.
        CommunicationTemplate.AddOrUpdateCommunicationTemplate(template, spanish)
        Assert.Same(spanish, CommunicationTemplate.GetCommunicationTemplateContentByLanguageID(2, templateID))
        Assert.Null(CommunicationTemplate.GetCommunicationTemplateContentByLanguageID(3, templateID))
        ' After deletion returns True, the type can no longer be found by its ID.
        Assert.True(CommunicationType.DeleteCommunicationType(type))
        Assert.Null(CommunicationType.GetCommunicationTypeByID(typeID))
    End Sub

    <Fact>
    Public Sub AVendorCommunicationJoinsItsVendorAndTemplate()
        Dim template As New VendorCommunicationTemplate With {.Name = "H8 letter", .Location = "h8.docx"}
        Dim templateID = VendorCommunication.AddOrUpdateVendorCommunicationTemplate(template)
        Assert.NotEqual(0, templateID)
        Assert.Same(template, VendorCommunication.GetCommunicationTemplateByName("H8 letter"))
        Dim vendor As New Vendor With {.ID = 9804}
        ' Setting the navigation properties fills in VendorID and TemplateID and adds the
        ' communication to both owners' collections.
        Dim c As New VendorCommunication With {.Vendor = vendor, .VendorCommunicationTemplate = template}
        Assert.Equal(9804, c.VendorID)
        Assert.Equal(templateID, c.TemplateID)
        Assert.Contains(c, vendor.VendorCommunications)
        Assert.Contains(c, template.VendorCommunications)
        ' Clearing the template resets TemplateID to Nothing and removes the communication from
        ' that template's collection.
        c.VendorCommunicationTemplate = Nothing
        Assert.Null(c.TemplateID)
        Assert.DoesNotContain(c, template.VendorCommunications)
    End Sub

    <Fact>
    Public Sub AnAddressChangeCreatesANotStartedVendorTask()
        ' The task is created from the vendor alone. Its type, priority and status IDs and its
        ' assignment date of today are expected to be set by the method itself.
        WICTask.CreateVendorPhysicalAddressChangedTask(New Vendor With {.ID = 9805, .ApplicationIdentifier = 705})
        Dim task = TasksFor(9805).Single()
        Assert.Equal(4, task.WICTaskTypeID)
        Assert.Equal(3, task.WICTaskPriorityLevelID)
        Assert.Equal(1, task.WICTaskStatusID)
        Assert.Equal(TormevoDate.Today, task.AssignmentDate)
        ' The description quotes the vendor by "A" plus its application identifier.
        Assert.Equal("Vendor Applicant 'A705' physical address has been updated.", task.Description)
    End Sub

    <Fact>
    Public Sub AVendorTaskWithoutAWicIDNamesTheVendorByItsApplicationID()
        WICTask.CreateMonitoringVisitReminderTask(New Vendor With {.ID = 9806, .Name = "Corner Market", .ApplicationIdentifier = 42})
        ' Without a WIC ID, the vendor is named with its application identifier in parentheses
        ' after its name.
        Assert.Equal("Vendor, Corner Market (A42), is due for a monitoring visit.", TasksFor(9806).Single().Description)
    End Sub

    <Fact>
    Public Sub ASavedTaskTakesItsIDAndIsVisible()
        Dim task As New WICTask With {.VendorID = 9809, .WICTaskTypeID = 9, .Description = "H13 task"}
        ' Save assigns a nonzero ID, and the visible-tasks query then returns that same instance.
        task.Save()
        Assert.NotEqual(0, task.ID)
        Assert.Same(task, TasksFor(9809).Single())
    End Sub

    <Fact>
    Public Sub PriorityCountsAreSkippedWithoutASelectedLocalAgency()
        ' With no local agency selected, the counts are not gathered. The tuple is expected to be
        ' (-1, 0, 0).
        Assert.Equal(Tuple.Create(-1, 0, 0), WICTask.GetWICTasksByPriorityCount())
    End Sub

End Class
