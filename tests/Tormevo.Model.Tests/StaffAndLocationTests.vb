''' <summary>Work location, permissions, staff, roles, clinics and agencies (IDs 972xx).</summary>
Public Class StaffAndLocationTests

    Private Shared Sub Keep(ParamArray items As Object())
        ' Puts the given objects into the in-memory data service so the AppUser, role, clinic and
        ' agency lookups below find them.
        Global.DataServices.InMemoryDataService.Keep(items)
    End Sub

    ''' <summary>Runs body with the given location selected, then puts the previous location back.</summary>
    Private Shared Sub AtLocation(context As LocationContext, state As StateAgency, agency As LocalAgency, body As Action)
        ' The three shared AppUser location values are saved before being replaced, so Finally
        ' restores them even when an assertion inside body throws.
        Dim previous = Tuple.Create(AppUser.LocationContext, AppUser.SelectedStateAgency, AppUser.SelectedLocalAgency)
        AppUser.LocationContext = context
        AppUser.SelectedStateAgency = state
        AppUser.SelectedLocalAgency = agency
        Try
            body()
        Finally
            AppUser.LocationContext = previous.Item1
            AppUser.SelectedStateAgency = previous.Item2
            AppUser.SelectedLocalAgency = previous.Item3
        End Try
    End Sub

    <Fact>
    Public Sub AtAnAgencyTheCurrentIDsComeFromItAndItsEbtClinicMakesItEbtEnabled()
        Dim agency As New LocalAgency With {.ID = 97201, .StateAgencyID = 97200, .Clinics = New List(Of Clinic) From {New Clinic With {.IsEBTEnabled = True}}}
        AtLocation(LocationContext.LocalAgency, Nothing, agency,
            Sub()
                ' No state agency is selected, so the state agency ID comes from the selected
                ' agency's StateAgencyID.
                Assert.Equal(97200, AppUser.GetStateAgencyID())
                Assert.Equal(97201, AppUser.GetLocalAgencyID())
                ' The agency counts as EBT-enabled because one of its clinics has IsEBTEnabled
                ' True.
                Assert.True(AppUser.IsCurrentLocationEbtEnabled())
            End Sub)
        Dim paperAgency As New LocalAgency With {.ID = 97202, .Clinics = New List(Of Clinic) From {New Clinic With {.IsEBTEnabled = False}}}
        ' An agency whose only clinic is not EBT-enabled makes the current location not
        ' EBT-enabled.
        AtLocation(LocationContext.LocalAgency, Nothing, paperAgency, Sub() Assert.False(AppUser.IsCurrentLocationEbtEnabled()))
    End Sub

    <Fact>
    Public Sub AccessLevelIsTheRolesLevelForThePermissionCode()
        Dim permission As New AppPermission With {.ID = 97210, .AppPermissionCode = 97211}
        ' The access levels are keyed by permission ID 97210, while callers ask by code 97211, so
        ' the lookup goes from code to permission to level.
        AppUser.AppUserPermissions = New List(Of AppPermission) From {permission}
        AppUser.WorkingHoursAppPermissionAccessLevels = New List(Of AppRoleAppPermissionAccessLevel) From {New AppRoleAppPermissionAccessLevel With {.AppPermissionID = 97210, .AccessLevelID = 3, .AllowLockedFieldOverride = True}}
        Try
            ' outside a clinic it is always working hours
            AtLocation(LocationContext.StateAgency, New StateAgency With {.ID = 97212}, Nothing,
                Sub()
                    Assert.Equal(3, AppUser.GetAccessLevelByAppPermissionCode(97211))
                    Assert.True(AppUser.GetAllowLockedFieldOverrideByAppPermissionCode(97211))
                    ' a code the user lacks, and no code at all, give no access
                    Assert.Equal(0, AppUser.GetAccessLevelByAppPermissionCode(97299))
                    Assert.Equal(0, AppUser.GetAccessLevelByAppPermissionCode(0))
                End Sub)
        Finally
            ' The shared permission lists are cleared afterwards so other tests do not inherit
            ' them.
            AppUser.AppUserPermissions = Nothing
            AppUser.WorkingHoursAppPermissionAccessLevels = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub VendorAgenciesAreThoseOfPermission200042OrNoneMarkedMinusOne()
        Dim user As New AppUser With {.ID = 97220}
        ' With True the list is empty.
        Assert.Empty(user.GetVendorAvailableLocalAgencyIDs(True))
        ' the in-memory data service holds no agency for this user under 200042: the list says "none" with -1
        Assert.Equal({-1}, user.GetVendorAvailableLocalAgencyIDs(False))
    End Sub

    <Fact>
    Public Sub UserSearchNeedsTheUserTypesTheSearcherMayManage()
        Keep(New AppUser With {.UserName = "areag.search1", .AppUserTypeID = 97230})
        ' A filter with no manageable user types returns no users at all.
        Assert.Empty(AppUser.GetUsersByCriteria(New AppUserSearchFilter))
        ' An empty list of manageable types likewise counts 0.
        Assert.Equal(0, AppUser.GetUserCountByCriteria(New AppUserSearchFilter With {.ManageableAppUserTypeIDs = New List(Of Integer)}))
        Dim filter As New AppUserSearchFilter With {.ManageableAppUserTypeIDs = New List(Of Integer) From {97230}}
        ' Once the searcher may manage type 97230, the kept user of that type is found.
        Assert.Contains(AppUser.GetUsersByCriteria(filter), Function(u) u.UserName = "areag.search1")
    End Sub

    <Fact>
    Public Sub ApprovingARoleRequestSavesTheRoleAndDropsTheRequest()
        Dim request As New AppUserAppRoleClinicApproval With {.AppUserID = 97240, .AppRoleID = 97241, .ClinicID = 97242, .LocalAgencyID = 97243, .FTE = 0.5D}
        Keep(request)
        ' Approval turns the request into a role assignment for the user.
        AppUserAppRoleClinicApproval.ApproveAppRoles(New List(Of AppUserAppRoleClinicApproval) From {request})
        Dim granted = AppUser.GetUserRolesClinic(97240).Where(Function(r) r.AppUserID = 97240).Single()
        ' The granted role carries the request's role, clinic and agency IDs.
        Assert.Equal({97241, 97242, 97243}, {granted.AppRoleID, granted.ClinicID.Value, granted.LocalAgencyID.Value})
        Assert.Equal(0.5D, granted.FTE)
        ' Once approved, the request no longer appears among the clinic's pending approvals.
        Assert.Empty(AppUserAppRoleClinicApproval.GetAppUserAppRoleClinicApprovalsByClinic(97242))
    End Sub

    <Fact>
    Public Sub DenyingRequestsMarksEachWithTheReason()
        Dim a As New AppUserAppRoleClinicApproval With {.AppUserID = 97244, .ClinicID = 97245}
        Dim b As New AppUserAppRoleClinicApproval With {.AppUserID = 97246, .ClinicID = 97245}
        Dim denial As New RoleApprovalDenial With {.DeniedItems = New List(Of AppUserAppRoleClinicApproval) From {a, b}, .Reason = "No training"}
        ' UpdateDeniedItems marks every item in DeniedItems with the one Reason.
        denial.UpdateDeniedItems()
        Dim kept = AppUserAppRoleClinicApproval.GetAppUserAppRoleClinicApprovalsByClinic(97245)
        ' Denied requests are still listed by clinic, each with status "Denied".
        Assert.Equal({"Denied", "Denied"}, kept.Select(Function(r) r.Status))
        Assert.All(kept, Sub(r) Assert.Equal("No training", r.DenialReason))
    End Sub

    <Fact>
    Public Sub RoleIsSavedWithItsAccessLevels()
        Dim role As New AppRole With {.Name = "AreaG Clerk"}
        ' The role is saved together with its access levels and can then be found by name among
        ' all roles.
        role.AddOrUpdateRoleDetails(New List(Of AppRoleAppPermissionAccessLevel) From {New AppRoleAppPermissionAccessLevel With {.AppPermissionID = 97250, .AccessLevelID = 2}})
        Assert.Contains(AppRole.GetAllAppRoles(), Function(r) r.Name = "AreaG Clerk")
    End Sub

    <Fact>
    Public Sub PermissionsAreListedByTheirParentCode()
        Keep(New AppPermission With {.AppPermissionCode = 97260, .Description = "AreaG parent"}, New AppPermission With {.AppPermissionCode = 97262})
        ' Only permissions with codes above 97200 are compared, to leave out other records; the
        ' kept 97262 is not among the results for parent 97260.
        Assert.Equal({"AreaG parent"}, SecurityModule.GetAllAppPermissionsByParentCode(97260).Where(Function(p) p.AppPermissionCode > 97200).Select(Function(p) p.Description))
    End Sub

    <Fact>
    Public Sub NavigationPagesNeedALoggedInUser()
        Dim nobody As New AppUser
        ' LogOut clears the logged-in state before the page list is asked for.
        nobody.LogOut()
        ' nobody logged in: no pages, and the service is not asked
        Assert.Empty(NavPage.GetNavPages())
        Keep(New NavPagesByClinicRoom With {.NavPageID = 97271, .NavPageName = "AreaG page"})
        ' Pages by clinic room come from the service, and the kept page is among those for room
        ' 97270.
        Assert.Contains(NavPagesByClinicRoom.GetNavPages(97270), Function(p) p.NavPageName = "AreaG page")
    End Sub

    <Fact>
    Public Sub TrainingTypeIsSavedReadByIDAndDeleted()
        Dim training As New StaffTrainingType With {.Description = "AreaG Breastfeeding basics"}
        ' Save gives the new training type the ID used by the lookups below.
        training.Save()
        Assert.Equal("AreaG Breastfeeding basics", StaffTrainingType.GetStaffTrainingTypeByID(training.ID).Description)
        Assert.True(training.Delete())
        ' After Delete returns True, the ID no longer finds the record.
        Assert.Null(StaffTrainingType.GetStaffTrainingTypeByID(training.ID))
    End Sub

    <Fact>
    Public Sub StaffFteIsReportedPerClinicOfTheAgency()
        Keep(New StaffReport With {.ClinicID = 97280, .AppRoleName = "Nutritionist", .FTECount = 0.755D})
        ' The report is filtered to clinic 97280 and must hold exactly one row for it.
        Dim row = StaffReport.GetStaffByClinicsReportingPeriod(False, New FiscalYear, 1, True, 97280).Where(Function(r) r.ClinicID = 97280).Single()
        Assert.Equal("Nutritionist", row.AppRoleName)
        ' the FTE reads rounded to 2 places, halves to even
        Assert.Equal(0.76D, row.FTECount)
    End Sub

    <Fact>
    Public Sub SavingAClinicSendsItsMailingAddressAndPhoneToEbt()
        Dim person As New ClinicContactPerson With {.Person = New Person With {.FirstName = "Ann"}}
        Dim clinic As New Clinic With {.ClinicName = "AreaG Clinic", .AlternateId = "9729", .LocalAgencyID = 97290, .IsMailingAddressDifferent = True, .ClinicContactPerson = person, .ClinicToAddresses = New List(Of ClinicToAddress)}
        clinic.UpdatePhysicalAndMailingAddress(New Address With {.City = "Austin"}, New Address With {.City = "Round Rock"})
        clinic.UpdateTelephoneAndFax("5125559729", "")
        ' The save runs at state-agency level; afterwards the clinic has an ID and is found
        ' through its agency.
        AtLocation(LocationContext.StateAgency, New StateAgency With {.ID = 97291}, Nothing, Sub() clinic.SaveInfo(False))
        Assert.NotEqual(0, clinic.ID)
        Assert.Contains(Clinic.GetClinicsByLocalAgencyIDs(New List(Of Integer) From {97290}), Function(c) c.ClinicName = "AreaG Clinic")
    End Sub

    <Fact>
    Public Sub ClinicsAreFoundByTheirAgencies()
        Keep(New Clinic With {.ClinicName = "AreaG North", .LocalAgencyID = 97300}, New Clinic With {.ClinicName = "AreaG South", .LocalAgencyID = 97301})
        ' Only the clinic of agency 97300 comes back; the one of agency 97301 is left out.
        Assert.Equal({"AreaG North"}, Clinic.GetClinicsByLocalAgencyIDs(New List(Of Integer) From {97300}).Select(Function(c) c.ClinicName))
    End Sub

    <Fact>
    Public Sub ClinicsNearAZipCodeComeFromTheService()
        Keep(New ClinicSearch With {.ClinicID = 97310, .ClinicName = "AreaG Near", .ClinicZipCode = "97310", .ClinicMiles = 2D})
        ' The search is by zip code and a radius of 5 miles; the kept clinic at 2 miles is among
        ' the results.
        Dim found = ClinicSearch.GetClinicsByMiles("97310", 5).Where(Function(c) c.ClinicID = 97310).Single()
        Dim copy As New ClinicSearch
        ' CopyValuesTo copies the found clinic's name and zip code onto the other instance.
        found.CopyValuesTo(copy)
        Assert.Equal({"AreaG Near", "97310"}, {copy.ClinicName, copy.ClinicZipCode})
    End Sub

    <Fact>
    Public Sub ClinicRoomsAreSavedAndListedPerClinic()
        ' Rooms for two clinics are saved in one call, with an empty list as the second argument.
        ClinicRoom.SaveRooms(New List(Of ClinicRoom) From {New ClinicRoom With {.ClinicID = 97340, .ClinicRoomName = "Room A"}, New ClinicRoom With {.ClinicID = 97341, .ClinicRoomName = "Room B"}}, New List(Of Integer))
        ' Listing by clinic returns only that clinic's room.
        Assert.Equal({"Room A"}, ClinicRoom.GetByClinicID(97340).Select(Function(r) r.ClinicRoomName))
    End Sub

    <Fact>
    Public Sub AgencyContactPersonIsSavedWithAnID()
        Dim agency As New LocalAgency With {.ID = 97350}
        ' The contact person comes back with the nonzero ID that saving gave it.
        Dim saved = agency.AddOrUpdateContactPerson(New LocalAgencyContactPerson With {.LocalAgencyID = 97350})
        Assert.NotEqual(0, saved.ID)
    End Sub

    <Fact>
    Public Sub AgencyContactPersonKeepsItsPrimaryPhoneIDThroughTheWire()
        Dim serializer As New System.Runtime.Serialization.DataContractSerializer(GetType(LocalAgencyContactPerson))
        Using stream As New IO.MemoryStream()
            serializer.WriteObject(stream, New LocalAgencyContactPerson With {.PrimaryTelephoneID = 97351})
            stream.Position = 0
            Dim received = DirectCast(serializer.ReadObject(stream), LocalAgencyContactPerson)
            ' PrimaryTelephoneID survives serialization even though no phone object went with it.
            Assert.Equal(CType(97351, Integer?), received.PrimaryTelephoneID)
            received.PrimaryTelephone = Nothing
            ' Setting PrimaryTelephone to Nothing also clears the ID.
            Assert.Null(received.PrimaryTelephoneID)
        End Using
    End Sub

    <Fact>
    Public Sub RemovingANewPhoneKeepsTheNewPrimaryPhone()
        Dim person As New LocalAgencyContactPerson
        Dim primary As New Phone, other As New Phone
        person.AddTelephoneObject(primary, True)
        person.AddTelephoneObject(other)
        person.RemoveTelephoneObject(other)
        ' Removing a phone that is not primary leaves the primary phone in place.
        Assert.Same(primary, person.PrimaryTelephone)
    End Sub

    <Fact>
    Public Sub AgencyRegisteredWithEbtIsKept()
        ' The agency is passed with a phone number, a person, an address, the number 97370 and
        ' False, and is then found by name.
        LocalAgency.SaveOrUpdateLAInEBT(New LocalAgency With {.LocalAgencyName = "AreaG EBT Agency", .AlternateId = "937"}, "5125559737", New Person, New Address, 97370, False)
        Assert.Equal("937", LocalAgency.GetLocalAgencyByName("AreaG EBT Agency").AlternateId)
    End Sub

    <Theory>
    <InlineData("2024-06-30", "A")>
    <InlineData("2024-07-01", "B")>
    <InlineData("2023-12-31", Nothing)>
    Public Sub TheRegionalAreaInEffectCoversTheDateBothEndsIncluded(day As String, expected As String)
        ' Area 1 runs from Jan 1 to Jun 30, 2024, and area 2 starts Jul 1 with no end date.
        Keep(New RegionalAreaClinic With {.ClinicID = 97390, .RegionalAreaID = 1, .EffectiveStartDate = #1/1/2024#, .EffectiveEndDate = #6/30/2024#},
             New RegionalAreaClinic With {.ClinicID = 97390, .RegionalAreaID = 2, .EffectiveStartDate = #7/1/2024#})
        ' The dates are parsed with the invariant culture so the year-month-day strings read the
        ' same on any machine.
        Dim found = RegionalArea.GetEffectiveRegionalAreaForClinic(97390, Date.Parse(day, Globalization.CultureInfo.InvariantCulture))
        ' Jun 30 gives area 1, so the end date is included; Jul 1 gives area 2; Dec 31, 2023 falls
        ' before both and gives Nothing.
        Assert.Equal(expected, If(found Is Nothing, Nothing, If(found.RegionalAreaID = 1, "A", "B")))
    End Sub

    <Fact>
    Public Sub StateAgencysEbtClinicIsTheFirstOfItsAgencies()
        Dim ebt As New Clinic With {.IsEBTEnabled = True}
        Dim state As New StateAgency With {.ID = 97400}
        state.LocalAgencies.Add(New LocalAgency With {.Clinics = New List(Of Clinic) From {New Clinic With {.IsEBTEnabled = False}}})
        state.LocalAgencies.Add(New LocalAgency With {.Clinics = New List(Of Clinic) From {ebt}})
        ' The first agency's only clinic is not EBT-enabled, so the search goes on to the second
        ' agency's clinic.
        Assert.Same(ebt, state.EBTEnabledClinic)
        ' Adding an agency to LocalAgencies sets its StateAgency to the state agency that holds
        ' it.
        Assert.Same(state, state.LocalAgencies.First().StateAgency)
    End Sub

    <Fact>
    Public Sub AnAgencyAddedAfterTheEbtClinicOfAnEmptyStateAgencyIsReadPointsAtIt()
        Dim state As New StateAgency With {.ID = 97401}
        ' With no agencies, EBTEnabledClinic is Nothing rather than an error.
        Assert.Null(state.EBTEnabledClinic)
        Dim added As New LocalAgency
        state.LocalAgencies.Add(added)
        ' An agency added after that read still gets its back-reference to the state agency.
        Assert.Same(state, added.StateAgency)
    End Sub

End Class
