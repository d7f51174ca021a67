Imports System.Reflection

''' <summary>Helpers: keep objects in the in-memory data service (InMemoryDataService.Keep).</summary>
Friend Module DataServiceSetup

    ''' <summary>Keeps lookups and other objects that no contract operation saves.</summary>
    Public Sub Keep(ParamArray items As Object())
        ' Prefers a DataServices assembly already loaded in this domain and loads it from the base
        ' directory only when absent, avoiding a second copy.
        Dim asm = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(Function(a) a.GetName().Name = "DataServices")
        If asm Is Nothing Then asm = Assembly.LoadFrom(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DataServices.dll"))
        ' The call is late-bound: the whole ParamArray is passed as one argument inside an Object
        ' array, because Invoke takes the parameter list.
        asm.GetType("DataServices.InMemoryDataService").GetMethod("Keep").Invoke(Nothing, New Object() {items})
    End Sub

    ''' <summary>
    ''' Builds an income frequency lookup in memory only; neither helper here touches the data
    ''' service.
    ''' </summary>
    Public Function Freq(id As Integer, factor As Short) As Lookup.IncomeFrequency
        Return New Lookup.IncomeFrequency With {.ID = id, .CalculationFactor = factor}
    End Function

    ''' <summary>
    ''' Wraps a new frequency built from the given ID and factor together with amount and duration.
    ''' </summary>
    Public Function Detail(freqID As Integer, factor As Short, amount As Decimal, duration As Integer) As IncomeDetail
        Return New IncomeDetail With {.IncomeFrequency = Freq(freqID, factor), .Amount = amount, .Duration = duration}
    End Function

End Module

''' <summary>Names, status codes, CNDS codes, phones and family contact data (pure rules).</summary>
Public Class NamesCodesAndPhonesTests

    <Fact>
    Public Sub FormatNameUsesTheMiddleInitialWhenThereIsOne()
        ' A middle initial gains a period and a space; an empty one leaves a single space between
        ' first and last name.
        Assert.Equal("Ann M. Lee", Individual.FormatName("Ann", "M", "Lee"))
        Assert.Equal("Ann Lee", Individual.FormatName("Ann", "", "Lee"))
        Assert.Equal("Ann M.", Individual.FormatFirstNameAndMiddleInitial("Ann", "M"))
        ' Nothing for the middle initial behaves like an empty one.
        Assert.Equal("Ann", Individual.FormatFirstNameAndMiddleInitial("Ann", Nothing))
    End Sub

    <Theory>
    <InlineData("N", "Applicant")>
    <InlineData("X", "Certification Expired")>
    <InlineData("X1", "Application Expired")>
    <InlineData("DQ", "Disqualified")>
    <InlineData("Q", Nothing)>
    Public Sub WicStatusCodeGivesItsName(code As String, name As String)
        ' Multi-letter codes such as X1 and DQ are matched whole, and an unknown code like Q gives
        ' Nothing rather than an error.
        Assert.Equal(name, Individual.GetWICStatusName(code))
    End Sub

    <Fact>
    Public Sub WicCategoryCodeGivesItsName()
        Assert.Equal("Non-Breastfeeding Woman", Individual.GetWICCategoryName("N"))
        Assert.Equal("Infant", Individual.GetWICCategoryName("I"))
        Assert.Null(Individual.GetWICCategoryName("Z"))
    End Sub

    <Fact>
    Public Sub CndsLanguageCodesMapBothWaysAndUnknownIsOther()
        ' Mapping runs both ways; an unknown name falls back to OT and an unknown code to Other.
        Assert.Equal("SP", CndsPersonHelper.GetLanguageCodeFromNameForCnds("Spanish"))
        Assert.Equal("French Creole", CndsPersonHelper.GetLanguageNameFromCodeForCnds("FR"))
        Assert.Equal("OT", CndsPersonHelper.GetLanguageCodeFromNameForCnds("Klingon"))
        Assert.Equal("Other", CndsPersonHelper.GetLanguageNameFromCodeForCnds("ZZ"))
    End Sub

    <Fact>
    Public Sub AddingAPrimaryPhoneDemotesThePreviousOne()
        Dim f As New Family
        ' The last argument marks the number primary; a second primary clears the flag on the
        ' first while both stay in Telephones.
        Dim first = f.AddTelephoneObject("6175550100", Nothing, False, False, True)
        Dim second = f.AddTelephoneObject("6175550111", Nothing, False, False, True)
        Assert.False(first.IsPrimary)
        Assert.True(second.IsPrimary)
        ' PrimaryTelephone returns the very object that was added, not a copy.
        Assert.Same(second, f.PrimaryTelephone)
        Assert.Equal(2, f.Telephones.Count)
    End Sub

    <Fact>
    Public Sub RemovingAnEqualCopyOfAPhoneRemovesTheFamilysPhone()
        Dim f As New Family
        Dim kept = f.AddTelephoneObject("6175550122", Nothing, True, False, True)
        Dim copy As Phone = Nothing
        ' CopyObject fills the ByRef target with a separate Phone, yet removal still drops the
        ' family's own phone and clears the primary slot.
        Phone.CopyObject(kept, copy)
        f.RemoveTelephoneObject(copy)
        Assert.Empty(f.Telephones)
        Assert.Null(f.PrimaryTelephone)
    End Sub

    <Fact>
    Public Sub AMailingAddressMarksItDifferentAndTheSameTextKeepsTheObject()
        Dim f As New Family
        ' A new family has no mailing address, so it is not marked different.
        Assert.False(f.IsMailingAddressDifferent)
        Dim a As New Address With {.StreetAddress1 = "1 Elm St", .City = "Boston", .ZipCode = "02101"}
        f.AddMailingAddressObject(a)
        Assert.True(f.IsMailingAddressDifferent)
        ' Street text that differs only in case counts as the same address, so the first object is
        ' kept.
        f.AddMailingAddressObject(New Address With {.StreetAddress1 = "1 ELM ST", .City = "Boston", .ZipCode = "02101"})
        Assert.Same(a, f.MailingAddress)
    End Sub

    <Fact>
    Public Sub PhonesFormatAsUsNumbersAndCopiesCompareEqual()
        Dim p As New Phone With {.ID = 4, .Number = "1-617-555-0100", .IsDoNotCall = True}
        ' The leading 1 is dropped and the ten digits are laid out in US style, while a five-digit
        ' number is only trimmed.
        Assert.Equal("(617) 555-0100", p.FormattedPhoneNumber())
        Assert.Equal("12345", New Phone With {.Number = " 12345 "}.FormattedPhoneNumber())
        Dim copy As Phone = Nothing
        Phone.CopyObject(p, copy)
        ' The value comparison covers IsDoNotCall, so flipping it alone makes the copy differ.
        Assert.True(copy.IsValueSameAs(p))
        copy.IsDoNotCall = False
        Assert.False(copy.IsValueSameAs(p))
        ' Copying Nothing sets the target to Nothing.
        Phone.CopyObject(Nothing, copy)
        Assert.Null(copy)
    End Sub

    <Fact>
    Public Sub AnUnsavedPersonWasNeverCertified()
        ' A new Child with no ID reports never certified.
        Assert.False(New Child().IsEverCertified)
    End Sub

End Class
