''' <summary>
''' EBT request messages built from a family's, clinic's and cardholder's data
''' (src/EBTCardIssuanceRequest.vb).
''' </summary>
Public Class EbtRequestTests

    <Fact>
    Public Sub CardRequestTakesClinicFamilyAndTheRightCardholder()
        Dim clinic As New Clinic With {.ID = 201, .EmailAddress = "clinic@example.org"}
        Dim family As New Family With {.ID = 202, .ClinicID = 299, .WicId = "F202", .EmailAddress = "family@example.org"}
        Dim guardian As New ParentGuardianCareTaker With {.ID = 203, .FirstName = "Gina", .LastName = "Guard"}

        ' a guardian is the cardholder of a family member; a missing birth date becomes Date.MinValue
        Dim child As New Child With {.ID = 204, .ParticipantID = "P204"}
        Dim request As New EBTCardIssuanceRequest("6001", clinic, family, child, guardian, Nothing)
        Assert.Equal(201, request.ClinicID)
        Assert.Equal("family@example.org", request.EmailAddress)
        Assert.Equal("F202", request.FamilyIdentifier)
        Assert.Equal(202, request.FamilyID)
        Assert.Equal(204, request.IndividualID)
        Assert.Equal(203, request.ParentGuardianCareTakerID)
        Assert.Equal("Gina Guard", request.FirstName & " " & request.LastName)
        Assert.Equal(Date.MinValue, request.DateOfBirth)

        ' a foster child is keyed by its own participant ID and holds the card itself
        Dim foster As New Child With {.ID = 205, .ParticipantID = "P205", .IsFosterChild = True, .FirstName = "Finn", .LastName = "Foster", .DateOfBirth = #4/5/2020#}
        Dim fosterRequest As New EBTCardIssuanceRequest("6002", Nothing, family, foster, guardian, Nothing)
        Assert.Equal(299, fosterRequest.ClinicID)
        Assert.Null(fosterRequest.FamilyID)
        Assert.Equal("P205", fosterRequest.FamilyIdentifier)
        Assert.Equal(205, fosterRequest.FosterIndividualID)
        Assert.Null(fosterRequest.ParentGuardianCareTakerID)
        Assert.Equal("Finn", fosterRequest.FirstName)
        Assert.Equal(#4/5/2020#, fosterRequest.DateOfBirth)
    End Sub

End Class
