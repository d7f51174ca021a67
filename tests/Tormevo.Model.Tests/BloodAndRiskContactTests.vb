''' <summary>
''' Contacts kept through the data service: blood work (src/BloodworkContact.vb), lead
''' tests (src/LeadTestContact.vb) and risk contacts (src/RiskContact.vb). Individual IDs 91xxx
''' belong to these tests.
''' </summary>
Public Class BloodAndRiskContactTests

    <Fact>
    Public Sub BloodworkIsSavedListedAndCopied()
        ' Saving must assign a positive ID, and listing by individual 91001 must then return
        ' exactly this one record, because the 91xxx IDs keep other tests' rows out of the list.
        Dim blood As New BloodworkContact With {.IndividualID = 91001, .Hemoglobin = 11.2D, .Hematocrit = 34D, .CollectedDate = #3/4/2024#}
        Assert.True(blood.AddOrUpdateBloodworkContact())
        Assert.True(blood.ID > 0)
        Dim listed = BloodworkContact.GetAllBloodworkContacts(91001)
        Assert.Equal(blood.ID, Assert.Single(listed).ID)
        ' Copy must carry over the measured values, the collected date and the ID itself, not
        ' reset the ID to zero.
        Dim copy = blood.Copy()
        Assert.Equal(11.2D, copy.Hemoglobin)
        Assert.Equal(34D, copy.Hematocrit)
        Assert.Equal(#3/4/2024#, copy.CollectedDate.Value)
        Assert.Equal(blood.ID, copy.ID)
    End Sub

    <Fact>
    Public Sub LeadTestIsSavedAndListed()
        Dim lead As New LeadTestContact With {.IndividualID = 91002, .LeadLevel = 4.2D, .CollectedDate = #5/6/2024#}
        Assert.True(lead.AddOrUpdateLeadTestContact())
        Dim listed = LeadTestContact.GetAllLeadTestContacts(91002)
        Assert.Equal(4.2D, Assert.Single(listed).LeadLevel)
        Assert.Equal(lead.ID, lead.Copy().ID)
        ' A level outside 1 to 99 is what the screens reject.
        Assert.InRange(lead.LeadLevel.Value, LeadTestContact.LeadLevelMinValue, LeadTestContact.LeadLevelMaxValue)
    End Sub

    <Fact>
    Public Sub RiskContactIsSavedWithItsDetails()
        Dim contact As New RiskContact With {.Individual = New Child With {.DateOfBirth = #1/1/2023#}}
        Dim kept As New RiskContactDetail With {.RiskFactorID = 91003}
        Dim dropped As New RiskContactDetail With {.RiskFactorID = 91004}
        ' Two details are added and one is removed, which leaves only factor 91003. Removing
        ' Nothing must be ignored rather than throw.
        contact.AddRiskContactDetail(kept)
        contact.AddRiskContactDetail(dropped)
        contact.RemoveRiskContactDetail(dropped)
        contact.RemoveRiskContactDetail(Nothing)
        contact.SaveRiskContact()
        Assert.True(contact.ID > 0)
        ' Reloading by the saved contact's ID shows that only the kept detail reached the data
        ' service and the removed one did not.
        Dim reloaded = RiskContact.RefreshRiskContactDetailsList(contact.ID)
        Assert.Equal(contact.ID, reloaded.ID)
        Assert.Equal(91003, Assert.Single(reloaded.RiskContactDetails).RiskFactorID)
    End Sub

End Class
