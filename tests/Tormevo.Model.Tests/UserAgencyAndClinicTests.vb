Imports System.Text.RegularExpressions

''' <summary>Reset IDs and verified users (src/AppUser.vb), monitoring scans (src/ClinicMonitoring.vb), agency hours (src/LocalAgencyHoursOfOperation.vb), profiles as text (src/UserProfileResponse.vb) and a new clinic's EBT save (src/Clinic.vb).</summary>
Public Class UserAgencyAndClinicTests

    ' A minimum length of 16 with 3 digits and 3 capitals is a valid setting; the 20-character
    ' reset ID must still be made
    <Fact>
    Public Sub AResetIDIsMadeForALongMinimumPasswordLength()
        Global.DataServices.InMemoryDataService.Keep(New SecurityConfiguration With {.AppUserTypeID = 9741, .PasswordMinimumCharacters = 16, .PasswordMinimumNumeric = 3, .PasswordMinimumSpecial = 2, .PasswordMinimumUppercase = 3})
        Global.DataServices.InMemoryDataService.Keep(New AppUser With {.UserName = "areag.slip.reset", .AppUserTypeID = 9741})
        Dim id = AppUser.PasswordResetRequest("areag.slip.reset", "slip@example.org").ResetPasswordID
        Assert.Matches("^[A-Za-z0-9]{20}$", id)
        Assert.True(Regex.Matches(id, "[0-9]").Count >= 3)
        Assert.True(Regex.Matches(id, "[A-Z]").Count >= 3)
    End Sub

    ' Hours and their agency stay joined from either side
    <Fact>
    Public Sub HoursJoinTheirAgencyFromEitherSide()
        Dim agency As New LocalAgency With {.ID = 9742}
        Dim monday As New LocalAgencyHoursOfOperation With {.DayOfWeek = 1}
        agency.HoursOfOperations.Add(monday)
        Assert.Equal(9742, monday.LocalAgencyID)
        Dim tuesday As New LocalAgencyHoursOfOperation With {.DayOfWeek = 2, .LocalAgency = agency}
        Assert.Equal(9742, tuesday.LocalAgencyID)
        Assert.Equal({monday, tuesday}, agency.HoursOfOperations.ToArray())
    End Sub

    ' A monitoring visit's scanned file is saved and the ID the service gave it handed back
    <Fact>
    Public Sub AMonitoringScanSaveHandsBackItsID()
        Dim doc As New ClinicMonitoringToScannedDocument
        Dim id = ClinicMonitoring.SaveScannedFileInformation(doc)
        Assert.NotEqual(0, id)
        Assert.Equal(doc.ID, id)
    End Sub

    ' The service's answer stands; a name it does not verify is not verified
    <Fact>
    Public Sub AUserNameTheServiceDoesNotVerifyIsNotVerified()
        Assert.False(AppUser.VerifyUser("areag.slip.nobody"))
    End Sub

    ' Each list is written once, not once per item
    <Fact>
    Public Sub AProfileWritesEachListOnce()
        Dim profile As New UserProfileResponse
        profile.Division.AddRange({"North", "South"})
        profile.Department.AddRange({"Nutrition", "Clinic"})
        Assert.EndsWith(",Division=North,South,Department=Nutrition,Clinic,", profile.ToString())
    End Sub

    ' A new clinic reaches the EBT save with the ID its save gave it, so no second clinic is made
    <Fact>
    Public Sub ANewClinicReachesTheEbtSaveWithItsNewID()
        Dim clinic As New Clinic With {.ClinicName = "AreaG slip clinic", .ClinicContactPerson = New ClinicContactPerson With {.Person = New Person}, .ClinicToAddresses = New List(Of ClinicToAddress)}
        clinic.UpdatePhysicalAndMailingAddress(New Address With {.City = "Austin"}, New Address With {.City = "Austin"})
        clinic.SaveInfo(False)
        Assert.Equal({clinic.ID}, Clinic.GetAllClinics().Where(Function(c) c.ClinicName = "AreaG slip clinic").Select(Function(c) c.ID))
    End Sub

End Class
