''' <summary>
''' The library's example: runs a few of its jobs and prints their results. The blood-work and
''' lead-test jobs keep their data through DataServicesFactory, which App.config points at the
''' in-memory data service of stubs/DataServices.
''' </summary>
Module Program

    Sub Main()
        Dim dateOfBirth = #1/15/2020#
        Dim onDate = #4/20/2022#
        Dim age As New Age(dateOfBirth, onDate)
        Console.WriteLine("Age of a child born {0:d} on {1:d}: {2} ({3} months, {4} days, food age {5} months)",
                          dateOfBirth, onDate, age, age.AgeInMonths, age.AgeInDays, age.FoodAgeInMonths)

        Dim individualID = 1
        Dim first As New BloodworkContact With {.IndividualID = individualID, .Hemoglobin = 11.2D, .Hematocrit = 34D, .CollectedDate = #3/4/2024#}
        Dim second As New BloodworkContact With {.IndividualID = individualID, .Hemoglobin = 12.6D, .Hematocrit = 37.5D, .CollectedDate = #9/4/2024#}
        first.AddOrUpdateBloodworkContact()
        second.AddOrUpdateBloodworkContact()
        For Each contact In BloodworkContact.GetAllBloodworkContacts(individualID)
            Console.WriteLine("Blood work {0} of participant {1}: collected {2:d}, hemoglobin {3} g/dL, hematocrit {4} %",
                              contact.ID, contact.IndividualID, contact.CollectedDate, contact.Hemoglobin, contact.Hematocrit)
        Next

        Dim lead As New LeadTestContact With {.IndividualID = individualID, .LeadLevel = 4.2D, .CollectedDate = #5/6/2024#}
        lead.AddOrUpdateLeadTestContact()
        For Each test In LeadTestContact.GetAllLeadTestContacts(individualID)
            Console.WriteLine("Lead test {0} of participant {1}: collected {2:d}, level {3} micrograms per dL",
                              test.ID, test.IndividualID, test.CollectedDate, test.LeadLevel)
        Next
    End Sub

End Module
