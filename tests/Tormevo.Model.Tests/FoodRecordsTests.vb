Imports DataServices

''' <summary>Food records kept through the data service (medical documentation, formula, FI links and exceptions).</summary>
Public Class FoodRecordsTests

    <Fact>
    Public Sub MedicalDocumentationIsSavedWithoutTheDetailsMarkedForDelete()
        ' Only the detail without MarkedForDelete should survive the save, so the list starts with
        ' one detail of each kind.
        Dim keep As New MedicalDocumentationDetail, drop As New MedicalDocumentationDetail With {.MarkedForDelete = True}
        Dim doc As New MedicalDocumentation With {.IndividualID = 98401, .MedicalDocumentationDetails = New List(Of MedicalDocumentationDetail) From {keep, drop}}
        ' Save returns the new ID and also writes it back to doc.ID, and the next asserts rely on
        ' both.
        Dim id = doc.Save()
        Assert.True(id > 0)
        Assert.Equal(id, doc.ID)
        ' Saving prunes the list in place: the one remaining entry is the same keep instance.
        Assert.Same(keep, Assert.Single(doc.MedicalDocumentationDetails))
        Assert.Same(doc, MedicalDocumentation.GetMedicalDocumentation(id))
        ' The lookup by individual returns the saved instance, and the neighbouring 98402 comes
        ' back empty, so results are filtered on IndividualID.
        Assert.Same(doc, Assert.Single(MedicalDocumentation.GetAllMedicalDocumentations(98401)))
        Assert.Empty(MedicalDocumentation.GetAllMedicalDocumentations(98402))
    End Sub

    <Fact>
    Public Sub TodaysMedicaidVerificationAndAReturnedFormulaAreFound()
        Dim v As New MedicaidVerification With {.IndividualID = 98411, .MedicaidNumber = "AREAC-M1"}
        MedicaidVerification.WriteVerificationRecord(v)
        ' The record was written today for 98411, so it is found; 98412 has no record and gets
        ' Nothing rather than an empty object.
        Assert.Same(v, MedicaidVerification.GetTodayVerificationRecord(98411))
        Assert.Null(MedicaidVerification.GetTodayVerificationRecord(98412))
        Dim returned As New ReturnedFormula
        ' Keep gives the record its ID, which the lookup on the next line needs.
        InMemoryDataService.Keep(returned)
        Assert.Same(returned, ReturnedFormula.GetReturnedFormula(returned.ID))
    End Sub

    <Fact>
    Public Sub AnFIIsLinkedToEachParticipation()
        Dim links = FoodInstrumentParticipation.CreateFoodInstrumentParticipations(98421, New List(Of Integer) From {5, 9})
        ' There is one link per participation, in the order given, and each carries the FI ID
        ' 98421 that was passed in.
        Assert.Equal({"98421 5", "98421 9"}, links.Select(Function(l) l.FoodInstrumentID & " " & l.ParticipationID).ToArray())
        Assert.True(FoodInstrumentParticipation.SaveorUpdateFoodInstrumenttoParticipations(links))
        ' Read back by FI ID, the participations come in saved order, 5 then 9.
        Assert.Equal({5, 9}, FoodInstrumentParticipation.GetFoodInstrumentParticipationsByFoodInstrumentID(98421).Select(Function(l) l.ParticipationID).ToArray())
        Assert.Empty(FoodInstrumentParticipation.GetFoodInstrumentParticipationsByFoodInstrumentID(98422))
    End Sub

    <Fact>
    Public Sub ReconciliationExceptionsAreFoundByFIAndID()
        Dim a As New FoodInstrumentReconciliationException With {.FoodInstrumentID = 98431, .PresentedSerialNumber = "1", .UpdatedSerialNumber = "2"}
        Dim b As New FoodInstrumentReconciliationException With {.FoodInstrumentID = 98431, .IsCompleted = True}
        InMemoryDataService.Keep(a, b)
        ' The completed exception b is returned alongside a, so the lookup by FI does not filter
        ' on IsCompleted, and the results come back in the order they were kept.
        Assert.Equal({a.ID, b.ID}, FoodInstrumentReconciliationException.GetFIReconciliationExceptionByFoodInstrumentID(98431).Select(Function(e) e.ID).ToArray())
        Assert.Same(b, FoodInstrumentReconciliationException.GetFoodInstrumentReconciliationExceptionbyId(b.ID))
        Assert.Empty(FoodInstrumentReconciliationException.GetFIReconciliationExceptionByFoodInstrumentID(98432))
    End Sub

    <Theory>
    <InlineData(False, False, False)>
    <InlineData(True, False, True)>
    <InlineData(False, True, True)>
    Public Sub AnOverpaymentIsReadOnlyOnceALetterOrEmailIsSent(letter As Boolean, email As Boolean, locked As Boolean)
        ' Either flag alone locks the row, and only a row with neither sent stays editable.
        Assert.Equal(locked, New FoodInstrumentOverpayment With {.CommunicationSent = letter, .EmailSent = email}.IsReadOnly)
    End Sub

    <Fact>
    Public Sub AnOverpaymentRowFindsItsFIBySerialNumber()
        Dim fi As New FoodInstrument With {.SerialNumber = 98440777D}
        InMemoryDataService.Keep(fi)
        ' The FI is matched on the exact serial number, so 98440778, one higher, finds nothing.
        Assert.Same(fi, New FoodInstrumentOverpayment With {.SerialNumber = 98440777D}.GetFoodInstrument())
        Assert.Null(New FoodInstrumentOverpayment With {.SerialNumber = 98440778D}.GetFoodInstrument())
    End Sub

End Class
