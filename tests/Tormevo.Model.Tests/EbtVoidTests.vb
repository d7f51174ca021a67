''' <summary>EBT void records built from issuance aggregations or food instrument details (src/Enrollment.vb).</summary>
Public Class EbtVoidTests

    ''' <summary>
    ''' Renders a detail as subcategory:quantity:ID so a whole list can be compared as one array. An
    ''' ID of 0 marks a detail that no save has numbered.
    ''' </summary>
    Private Shared Function Detail(v As EBTVoidDetail) As String
        Return v.FoodSubcategoryID & ":" & v.Quantity & ":" & v.ID
    End Function

    <Fact>
    Public Sub VoidHasADetailPerAggregationAndACopyGetsFreshDetails()
        Dim milk As New FoodSubcategory With {.ID = 2301}
        Dim cheese As New FoodSubcategory With {.ID = 2302}
        Dim before = TormevoDateTime.Now
        ' Milk appears twice on purpose. The expected details keep all three aggregations in input
        ' order, so CreateEBTVoid does not merge repeated subcategories.
        Dim family = EBTVoid.CreateEBTVoid(2310, 23, #6/1/2024#, #6/30/2024#, 2324,
            New List(Of FoodIssuanceAggregation) From {New FoodIssuanceAggregation(milk, 3D), New FoodIssuanceAggregation(cheese, 1D), New FoodIssuanceAggregation(milk, 0.5D)})
        Assert.Equal(2310, family.FamilyID)
        Assert.Null(family.FosterIndividualID)
        Assert.Equal({23, 2324}, {family.ClinicID, family.ParticipationMonthID})
        Assert.Equal(#6/30/2024#, family.LastUseDate)
        ' PrintDate is stamped when the void is created, so it cannot fall before the time taken
        ' just above.
        Assert.True(family.PrintDate >= before)
        ' duplicates stay apart
        Assert.Equal({"2301:3:0", "2302:1:0", "2301:0.5:0"}, family.EBTVoidDetails.Select(AddressOf Detail).ToArray())

        ' The foster-child variant reads food instrument details instead of aggregations and fills
        ' FosterIndividualID, leaving FamilyID null.
        Dim foster = EBTVoid.CreateEBTVoidForFosterChild(2320, 23, #7/1/2024#, #7/31/2024#, 2325,
            New List(Of FoodInstrumentDetail) From {New FoodInstrumentDetail With {.FoodSubcategory = cheese, .Quantity = 2D}})
        Assert.Equal(2320, foster.FosterIndividualID)
        Assert.Null(foster.FamilyID)
        Assert.Equal({"2302:2:0"}, foster.EBTVoidDetails.Select(AddressOf Detail).ToArray())

        ' the copy keeps its own ID and gets new details (no detail IDs)
        family.EBTVoidDetails(0).ID = 99
        ' The target starts with a stale detail for subcategory 1. Its absence after the copy
        ' shows that CopyTo replaces the detail list rather than appending to it.
        Dim copy As New EBTVoid With {.ID = 2399, .EBTVoidDetails = New List(Of EBTVoidDetail) From {New EBTVoidDetail With {.FoodSubcategoryID = 1}}}
        family.CopyTo(copy)
        Assert.Equal(2399, copy.ID)
        Assert.Equal({2310, 2324}, {copy.FamilyID.Value, copy.ParticipationMonthID})
        Assert.Equal(family.PrintDate, copy.PrintDate)
        ' The source's first detail was given ID 99 above, yet the copied one reads 0, so detail
        ' IDs are not carried over.
        Assert.Equal({"2301:3:0", "2302:1:0", "2301:0.5:0"}, copy.EBTVoidDetails.Select(AddressOf Detail).ToArray())
        Assert.NotSame(family.EBTVoidDetails(1), copy.EBTVoidDetails(1))
    End Sub

    <Fact>
    Public Sub ASavedVoidGivesEachDetailItsID()
        Dim void As New EBTVoid With {.FamilyID = 2330, .EBTVoidDetails = New List(Of EBTVoidDetail) From {
            New EBTVoidDetail With {.ID = 2331, .FoodSubcategoryID = 2301}, New EBTVoidDetail With {.FoodSubcategoryID = 2302}}}
        ' Saving keeps the detail that already had ID 2331 and numbers only the unsaved one.
        void.AddOrUpdate()
        Assert.True(void.ID > 0)
        Assert.Equal(2331, void.EBTVoidDetails(0).ID)
        Assert.True(void.EBTVoidDetails(1).ID > 2331)
    End Sub

End Class
