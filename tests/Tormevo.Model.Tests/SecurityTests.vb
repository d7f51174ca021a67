Imports System.Text.RegularExpressions

''' <summary>Users, passwords, SSO, clinics and agencies.</summary>
Public Class SecurityTests

    ''' <summary>Keeps objects through the in-memory data service (IDs and names 97xx / "areag.").</summary>
    Private Shared Sub Keep(ParamArray items As Object())
        ' Puts the given objects into the in-memory data service so that the AppUser and other
        ' lookups below find them.
        Global.DataServices.InMemoryDataService.Keep(items)
    End Sub

    Private Shared Function CountOf(text As String, pattern As String) As Integer
        ' With a one-character class as the pattern, the match count equals the number of
        ' characters of that class in the text.
        Return Regex.Matches(text, pattern).Count
    End Function

    <Fact>
    Public Sub AFailedLoginSetsNoCredential()
        ' status is passed by reference to AuthenticateUser, and the assert after the call checks
        ' that it holds UserDoesNotExists.
        Dim status As AppUser.ReturnCode = AppUser.ReturnCode.UserDoesNotExists
        Dim clinicStatus As AssociatedLocationStatus = Nothing
        Dim external As Boolean
        Dim message As String = Nothing
        ' No user named "areag.nobody" is kept, so nothing matches and the call returns Nothing.
        Dim user = AppUser.AuthenticateUser("areag.nobody", "wrong", status, clinicStatus, external, message)
        Assert.Null(user)
        Assert.Equal(AppUser.ReturnCode.UserDoesNotExists, status)
        ' LoginUserName is shared state; the failed attempt must not have written the attempted
        ' name into it.
        Assert.NotEqual("areag.nobody", AppUser.LoginUserName)
    End Sub

    <Fact>
    Public Sub PasswordHashIsBase64OfMd5OfLowerUserNameAndPassword()
        ' MD5("areag.jane" & "Secret1!") in Base64
        Assert.Equal("zW1b8r5RFW21Iw/zQIY0Vo==", AppUser.HashPassword("AreaG.Jane", "Secret1!"))
        ' The mixed-case user name gives the same hash as the lower-case one used in the line
        ' above.
        Dim user As New AppUser With {.UserName = "AreaG.Jane", .Password = "Secret1!"}
        ' EncryptAndSavePassword returns the hash and also replaces the plain-text Password on the
        ' object with it.
        Assert.Equal("zW1b8r5RFW21Iw/zQIY0Vo==", user.EncryptAndSavePassword())
        Assert.Equal("zW1b8r5RFW21Iw/zQIY0Vo==", user.Password)
    End Sub

    ''' <summary>
    ''' Each failing row breaks one rule: "abcdef1@" lacks a capital, "Abcdefg@" a digit, "Abcdef12"
    ''' a special, "Ab1@" is 4 characters (under 8), "Abcdefghij1@x" is 13 (over 12), and the empty
    ''' string fails as well.
    ''' </summary>
    <Theory>
    <InlineData("Abcdef1@", True)>
    <InlineData("abcdef1@", False)>
    <InlineData("Abcdefg@", False)>
    <InlineData("Abcdef12", False)>
    <InlineData("Ab1@", False)>
    <InlineData("Abcdefghij1@x", False)>
    <InlineData("", False)>
    Public Sub PasswordNeedsLengthDigitCapitalAndSpecial(password As String, valid As Boolean)
        ' 8 to 12 characters, at least one digit, one capital and one of @#$%^&+=
        Assert.Equal(valid, AppUser.ValidatePassword(password, 8, 12, 1, 1, 1))
    End Sub

    <Fact>
    Public Sub RandomPasswordFollowsTheUserTypesSecurityConfiguration()
        ' GenerateRandomPassword finds this configuration through the user's AppUserTypeID of
        ' 9701.
        Keep(New SecurityConfiguration With {.AppUserTypeID = 9701, .PasswordMinimumCharacters = 10, .PasswordMinimumNumeric = 2, .PasswordMinimumSpecial = 1, .PasswordMinimumUppercase = 2})
        Dim password = (New AppUser With {.AppUserTypeID = 9701}).GenerateRandomPassword()
        ' 10 characters: 2 digits, 1 special, 2 capitals and the other 5 lower case
        Assert.Equal(10, password.Length)
        ' The asserts check exact counts, not minimums, so the generator adds no digits, specials
        ' or capitals beyond those the configuration asks for.
        Assert.Equal(2, CountOf(password, "[0-9]"))
        Assert.Equal(1, CountOf(password, "[@#$%^&+=]"))
        Assert.Equal(2, CountOf(password, "[A-Z]"))
        Assert.Equal(5, CountOf(password, "[a-z]"))
    End Sub

    <Fact>
    Public Sub PasswordResetRequestGivesAThreeDayIDThatTheSecurityAnswerVerifies()
        Keep(New SecurityConfiguration With {.AppUserTypeID = 9702, .PasswordMinimumCharacters = 8, .PasswordMinimumNumeric = 2, .PasswordMinimumSpecial = 1, .PasswordMinimumUppercase = 2})
        ' The user is kept with security question 4 and the answer "Rex", which the verification
        ' below must match.
        Keep(New AppUser With {.UserName = "areag.reset", .AppUserTypeID = 9702, .SecurityQuestionID = 4, .SecurityQuestionAnswer = "Rex"})
        Dim user = AppUser.PasswordResetRequest("areag.reset", "reset@example.org")
        ' a 20-character reset ID of letters and digits only (no specials), valid for three days
        Assert.Matches("^[A-Za-z0-9]{20}$", user.ResetPasswordID)
        ' The expiry is set during the call, while Now is read afterwards, so the one-minute lower
        ' margin allows for the time between the two.
        Assert.InRange(user.ResetPasswordExpiryDate.Value, Now.AddDays(3).AddMinutes(-1), Now.AddDays(3))
        ' Verification needs the reset ID, the user name, the question ID and the answer to all
        ' match; the wrong answer "Max" alone turns it to False.
        Assert.True(AppUser.ResetPasswordVerification(user.ResetPasswordID, "areag.reset", 4, "Rex"))
        Assert.False(AppUser.ResetPasswordVerification(user.ResetPasswordID, "areag.reset", 4, "Max"))
    End Sub

    <Fact>
    Public Sub PasswordResetForAnUnknownUserIsRefused()
        ' An unknown user name makes the request throw ArgumentException instead of returning
        ' Nothing.
        Assert.Throws(Of ArgumentException)(Sub() AppUser.PasswordResetRequest("areag.unknown", "x@example.org"))
    End Sub

    <Fact>
    Public Sub APasswordChangeWithNoSecurityQuestionChosenIsStillSent()
        ' status is passed by reference and starts as PasswordReset; the call must leave it
        ' PasswordReset.
        Dim status As AppUser.ReturnCode = AppUser.ReturnCode.PasswordReset
        Dim user As New AppUser With {.UserName = "areag.change"}
        ' Nothing is passed for both the security question and its answer.
        user.SavePasswordChange(9707, "Secret1!", Nothing, Nothing, status)
        Assert.Equal(AppUser.ReturnCode.PasswordReset, status)
    End Sub

    <Fact>
    Public Sub GeneratedPasswordHoldsEveryRequiredClassEvenWhenLongerThanThePool()
        ' The output is random, so 40 runs make it unlikely that a missing class passes by chance.
        For i = 1 To 40
            ' Length 12 with a minimum of one each of digit, capital, lower-case letter and
            ' special character.
            Dim password = RandomPassword.Generate(12, 1, 1, 1, 1)
            Assert.Equal(12, password.Length)
            Assert.Matches("[0-9]", password)
            Assert.Matches("[A-Z]", password)
            Assert.Matches("[a-z]", password)
            Assert.Matches("[@#$%^&+=]", password)
        Next
    End Sub

    <Fact>
    Public Sub GeneratedPasswordRejectsImpossibleOrEmptyLengths()
        ' Four required characters (1 + 1 + 1 + 1) cannot fit in length 3, so Generate throws
        ' ArgumentException, while length 0 returns Nothing instead of throwing.
        Assert.Throws(Of ArgumentException)(Function() RandomPassword.Generate(3, 1, 1, 1, 1))
        Assert.Null(RandomPassword.Generate(0, 1, 1, 1, 1))
    End Sub

    <Fact>
    Public Sub UserNameSuggestionsSkipNamesAlreadyTaken()
        Keep(New AppUser With {.UserName = "areag.nurse1"}, New AppUser With {.UserName = "areag.nurse3"})
        ' With nurse1 and nurse3 taken, suggestions count up from 1 and skip the taken numbers
        ' until three are found: 2, 4, 5.
        Assert.Equal({"areag.nurse2", "areag.nurse4", "areag.nurse5"}, AppUser.GetUserNameSuggestions("areag.nurse"))
        Dim code As AppUser.ReturnCode
        ' CheckExistingUserName reports its result through the code argument, passed by reference.
        AppUser.CheckExistingUserName("areag.nurse1", code)
        Assert.Equal(AppUser.ReturnCode.UserAlreadyExists, code)
        AppUser.CheckExistingUserName("areag.nurse2", code)
        Assert.Equal(AppUser.ReturnCode.UserDoesNotExists, code)
    End Sub

    ' An encrypt/decrypt round trip
    <Fact>
    Public Sub SsoPassKeyRoundTripsUserPasswordRedirectAndSession()
        Dim sso As New SSO With {.UserName = "areag.sso", .Password = "pw", .RedirectUrl = "https://clinic.example.org/home", .SessionID = "S-9701"}
        ' SSOEncrypt returns True and leaves the encoded pass key in SSOPasskey.
        Assert.True(sso.SSOEncrypt())
        Dim back As New SSO
        ' Decrypting into a fresh instance must restore all four fields set on the original.
        Assert.True(back.SSODecrypt(sso.SSOPasskey))
        Assert.Equal("areag.sso", back.UserName)
        Assert.Equal("pw", back.Password)
        Assert.Equal("https://clinic.example.org/home", back.RedirectUrl)
        Assert.Equal("S-9701", back.SessionID)
        ' A Base64 string that SSOEncrypt did not produce makes SSODecrypt return False rather
        ' than throw.
        Assert.False(New SSO().SSODecrypt("bm90IGEgcGFzcyBrZXk="))
    End Sub

    <Fact>
    Public Sub DesEncryptionRoundTripsWithTheFirstEightKeyCharacters()
        ' The text is encrypted with a longer key and decrypted with only its first eight
        ' characters; the round trip still works, so the characters after the eighth make no
        ' difference here.
        Dim secret = Encryption64.Encrypt("user;pass", "abcdefgh-ignored")
        Assert.Equal("user;pass", Encryption64.Decrypt(secret, "abcdefgh"))
    End Sub

    <Fact>
    Public Sub FailedDesEncryptionGivesNoTextRatherThanTheErrorMessage()
        ' Input that is not Base64 decrypts to Nothing.
        Assert.Null(Encryption64.Decrypt("%%not base64%%", "abcdefgh"))
        ' A five-character key, shorter than the eight used, makes Encrypt return Nothing.
        Assert.Null(Encryption64.Encrypt("user;pass", "short"))
    End Sub

    <Fact>
    Public Sub ProfileAndAuthenticationResponsesAsText()
        Dim profile As New UserProfileResponse With {.LastName = "Doe", .FirstName = "Jane", .Email = "j@x.org", .GUID = "g-1", .UserID = "hidden"}
        profile.Division.Add("North")
        ' Fields come in a fixed order as name=value, with unset ones left empty, UserID left out,
        ' and the one division entry followed by a trailing comma.
        Assert.Equal("LastName=Doe,FirstName=Jane,MiddleName=,Suffix=,Email=j@x.org,Manager=,GUID=g-1,Division=North,", profile.ToString())
        Dim response As New UserAuthenticationResponse With {.IsAuthenticated = True, .ResponseCode = "200", .ResponseMessage = "ok"}
        ' Unlike the profile text, this one has no trailing comma.
        Assert.Equal("IsAuthenticated=True,ResponseCode=200,ResponseMessage=ok", response.ToString())
    End Sub

    <Theory>
    <InlineData(2, "Clerk 2")>
    <InlineData(0, "Clerk")>
    Public Sub StaffRoleNameCarriesItsSequenceNumber(sequence As Integer, expected As String)
        ' Name is the AppRole's name with the sequence number appended after a space; a sequence
        ' of 0 gives the bare name.
        Dim role As New GenericStaffRole With {.AppRole = New AppRole With {.Name = "Clerk"}, .SequenceNumber = sequence}
        Assert.Equal(expected, role.Name)
    End Sub

    <Fact>
    Public Sub ClinicWorkingDaysComeFromItsDefaultWorkingDayRecord()
        Dim clinic As New Clinic
        clinic.UpdateClinicDefaultWorkingDay(New ClinicDefaultWorkingDay With {.IsWorkingSunday = True, .IsWorkingMonday = True, .IsWorkingWednesday = True})
        ' Flags were set for Sunday, Monday and Wednesday, but Sunday comes last, so the list runs
        ' Monday first rather than in DayOfWeek order, where Sunday is 0.
        Assert.Equal(New List(Of DayOfWeek) From {DayOfWeek.Monday, DayOfWeek.Wednesday, DayOfWeek.Sunday}, clinic.WorkingDays)
        ' Passing Nothing for the working-day record throws.
        Assert.ThrowsAny(Of Exception)(Sub() clinic.UpdateClinicDefaultWorkingDay(Nothing))
    End Sub

    <Fact>
    Public Sub ClinicTelephoneIsTypeOneAndFaxTypeFive()
        Dim clinic As New Clinic
        clinic.UpdateTelephoneAndFax("5125550100", "5125550199")
        ' The telephone is stored as phone type 1 and the fax as phone type 5.
        Assert.Equal("5125550100", clinic.ClinicToPhones.Single(Function(p) p.Phone.PhoneTypeID = 1).Phone.Number)
        Assert.Equal("5125550199", clinic.ClinicToPhones.Single(Function(p) p.Phone.PhoneTypeID = 5).Phone.Number)
        clinic.UpdateTelephoneAndFax("5125550111", "")
        ' Updating with an empty fax removes the fax entry, so only the telephone remains.
        Assert.Equal({"5125550111"}, clinic.ClinicToPhones.Select(Function(p) p.Phone.Number))
    End Sub

    <Fact>
    Public Sub ClinicMailingAddressIsKeptOnlyWhileItDiffers()
        Dim clinic As New Clinic With {.ClinicToAddresses = New List(Of ClinicToAddress), .IsMailingAddressDifferent = True}
        Dim physical As New Address With {.City = "Austin"}
        Dim mailing As New Address With {.City = "Round Rock"}
        clinic.UpdatePhysicalAndMailingAddress(physical, mailing)
        ' While IsMailingAddressDifferent is True, the clinic holds two address links, one flagged
        ' as mailing and one not.
        Assert.Same(mailing, clinic.ClinicToAddresses.Single(Function(a) a.IsMailingAddress.GetValueOrDefault()).Address)
        Assert.Same(physical, clinic.ClinicToAddresses.Single(Function(a) Not a.IsMailingAddress.GetValueOrDefault()).Address)
        clinic.IsMailingAddressDifferent = False
        clinic.UpdatePhysicalAndMailingAddress(physical, mailing)
        ' After the flag is cleared, the same update keeps only the physical address and drops the
        ' mailing link.
        Assert.Equal({physical}, clinic.ClinicToAddresses.Select(Function(a) a.Address))
    End Sub

    <Fact>
    Public Sub ContactPersonKeepsOnePrimaryPhone()
        Dim person As New ClinicContactPerson
        Dim first As New Phone With {.Number = "5125550001"}
        Dim second As New Phone With {.Number = "5125550002"}
        person.AddTelephoneObject(first, True)
        ' Adding a second phone as primary clears IsPrimary on the first, so only one phone stays
        ' primary.
        person.AddTelephoneObject(second, True)
        Assert.False(first.IsPrimary)
        Assert.True(second.IsPrimary)
        Assert.Same(second, person.PrimaryTelephone)
        ' The phone removed is a new object with the same number, so removal matches on number,
        ' not on reference.
        person.RemoveTelephoneObject(New Phone With {.Number = "5125550002"})
        ' Removing the primary phone leaves no primary; the remaining phone is not promoted.
        Assert.Null(person.PrimaryTelephone)
        Assert.Equal({"5125550001"}, person.ClinicContactPersonToPhones.Select(Function(p) p.Phone.Number))
    End Sub

    <Theory>
    <InlineData("12345", "45", "12345")>
    <InlineData("7", "07", "007")>
    Public Sub AlternateIDsAreCutOrPadded(agencyAlternateID As String, clinicPart As String, padded As String)
        ' The clinic part is cut to the last two characters ("12345" gives "45") or padded with a
        ' zero ("7" gives "07"); the agency ID is padded to three ("007"), and a longer one stays
        ' as it is.
        Assert.Equal(clinicPart, (New Clinic With {.AlternateId = agencyAlternateID}).GetClinicAlternateIDByTruncatingLocalAgencyAlternateID())
        Assert.Equal(padded, (New LocalAgency With {.AlternateId = agencyAlternateID}).GetAlternateIDByPadLeftZero())
    End Sub

    <Fact>
    Public Sub AgencyDisplayNameAndFirstEbtClinic()
        Dim paper As New Clinic With {.IsEBTEnabled = False}
        Dim unset As New Clinic
        Dim ebt As New Clinic With {.IsEBTEnabled = True}
        Dim agency As New LocalAgency With {.AlternateId = "7", .LocalAgencyName = "North", .Clinics = New List(Of Clinic) From {paper, unset, ebt}}
        ' DisplayName joins the alternate ID and the agency name with " - ".
        Assert.Equal("7 - North", agency.DisplayName)
        ' EBTEnabledClinic skips the False and unset clinics and returns the first clinic whose
        ' flag is True.
        Assert.Same(ebt, agency.EBTEnabledClinic)
        ' DayOfWeek is a Short: 0 gives Sunday, 6 gives Saturday, and 7, outside the week, gives
        ' an empty string.
        Assert.Equal({"Sunday", "Saturday", ""}, {0S, 6S, 7S}.Select(Function(d) (New LocalAgencyHoursOfOperation With {.DayOfWeek = d}).Day))
    End Sub

    <Fact>
    Public Sub WicStaffIsReadByID()
        Keep(New WICStaff With {.ID = 9703})
        Assert.Equal(9703, WICStaff.GetWICStaffByID(9703).ID)
        ' An ID with no kept record gives Nothing rather than throwing.
        Assert.Null(WICStaff.GetWICStaffByID(9799))
    End Sub

    ' Appointment types found by an enum's string value
    <Fact>
    Public Sub ClinicFindsItsSystemDefinedAppointmentTypesByTheirStringValue()
        Keep(New AppointmentType With {.ClinicID = 9704, .Name = "Initial Certification", .IsSystemDefined = True, .IsEnabled = True},
             New AppointmentType With {.ClinicID = 9704, .Name = "Food Benefit Issuance", .IsSystemDefined = False, .IsEnabled = True})
        Dim clinic As New Clinic With {.ID = 9704}
        ' The system-defined type kept for clinic 9704 is found by its name.
        Assert.Equal("Initial Certification", clinic.InitialCertificationAppointmentType.Name)
        ' The Food Benefit Issuance record exists for this clinic but is not system defined, so
        ' the property is Nothing.
        Assert.Null(clinic.FoodBenefitIssuanceAppointmentType)
    End Sub

    <Fact>
    Public Sub SecurityConfigurationIsReadPerUserType()
        Keep(New SecurityConfiguration With {.AppUserTypeID = 9705, .MaximumFailedAttempts = 3}, New SecurityConfiguration With {.AppUserTypeID = 9706, .MaximumFailedAttempts = 5})
        ' Two configurations are kept; the lookup returns the one for the requested user type,
        ' 9706 giving 5 attempts.
        Assert.Equal(5, SecurityConfiguration.GetSecurityConfiguration(9706).MaximumFailedAttempts)
        Assert.Null(SecurityConfiguration.GetSecurityConfiguration(9799))
    End Sub

    <Fact>
    Public Sub LocalAgencyIsFoundByName()
        Keep(New LocalAgency With {.LocalAgencyName = "AreaG Agency", .AlternateId = "97"})
        ' The agency is found by its exact name.
        Assert.Equal("97", LocalAgency.GetLocalAgencyByName("AreaG Agency").AlternateId)
    End Sub

End Class
