''' <summary>Remaining balances voided without a family or an individual (src/VoidRemainingEBTBenefitsWorkflow.vb), an error code by its ID (src/Lookup/ReferenceTable.DataAndLookups.vb) and a saved EBT file run (src/EBTFile.vb).</summary>
Public Class EbtVoidErrorCodeAndFileRunTests

    ' With neither a family nor an individual no void is made, so none is recorded or sent
    <Fact>
    Public Sub ABalanceWithNeitherFamilyNorIndividualMakesNoVoid()
        SyncLock Configuration.Current.ParticipationMonths
            If Not Configuration.Current.ParticipationMonths.Any(Function(m) m.Year = 2098 AndAlso m.Month = 5) Then Configuration.Current.ParticipationMonths.Add(New ParticipationMonth With {.ID = 2405, .Year = 2098, .Month = 5})
        End SyncLock
        Dim balance As New FoodInstrument With {.FirstUseDate = #5/1/2098#, .LastUseDate = #5/31/2098#,
            .FoodInstrumentDetails = New List(Of FoodInstrumentDetail) From {New FoodInstrumentDetail With {.FoodSubcategoryID = 2441, .Quantity = 2D}}}
        Dim workflow As New VoidRemainingEBTBenefitsWorkflow(Nothing, Nothing, 0, Nothing)
        Assert.Empty(workflow.VoidEBTBalances(24, Nothing, Nothing, New List(Of FoodInstrument) From {balance}))
        Assert.Empty(workflow.VoidEBTBalances(24, 0, 0, New List(Of FoodInstrument) From {balance}))
    End Sub


    ' An error code's ID gives back the code, not its name
    <Fact>
    Public Sub AnErrorCodeIDGivesBackTheCodeNotItsName()
        EbtTests.EnsureLookup(Configuration.Current.EBTErrorCodes, New Lookup.EBTErrorCode With {.ID = 9407, .ErrorCode = "D7X2", .Name = "Area D benefit already voided", .IsActive = True})
        Assert.Equal("D7X2", Lookup.EBTErrorCode.GetErrorCode(9407))
    End Sub

    ' A file run the service saves answers True and takes the saved ID
    <Fact>
    Public Sub ASavedFileRunAnswersTrue()
        Dim run As New EBTFile With {.EBTFileName = "aread-slip-run.txt"}
        Assert.True(run.Save())
        Assert.NotEqual(0, run.ID)
    End Sub

End Class
