Imports Tormevo.Model.Lookup

''' <summary>
''' Runs a test step in an application domain of its own. The in-memory data service keeps one
''' store per domain, so a step that reads every kept object of a kind (the corporation file reads
''' every VendorParent, the ACH file every payment request) sees only what it keeps itself. The
''' step returns plain text; the test asserts on it in its own domain.
''' </summary>
Public Class OwnStoreRunner
    Inherits MarshalByRefObject

    Public Function Run(job As Func(Of String())) As String()
        Return job()
    End Function

    ''' <summary>
    ''' The new domain reads a copy of the test configuration that names the in-memory data service's assembly by
    ''' the absolute path the test's own reference loads it from, so DataServicesFactory and the test
    ''' keep to one copy of the store.
    ''' </summary>
    Public Shared Function RunInOwnStore(job As Func(Of String())) As String()
        Dim config = System.Xml.Linq.XDocument.Load(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile)
        Dim settings = config.Root.Element("appSettings")
        settings.Elements("add").Single(Function(e) e.@key = "DataService_AssemblyPath").@value = GetType(DataServices.InMemoryDataService).Assembly.Location
        settings.Add(<add key="DataService_AssemblyPath_IsAbsolute" value="Y"/>)
        Dim configFile = IO.Path.Combine(IO.Path.GetTempPath(), "areaDE-own-store-" & Guid.NewGuid().ToString("N") & ".config")
        config.Save(configFile)
        Dim setup As New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = configFile}
        Dim domain = AppDomain.CreateDomain("Area D/E own store", Nothing, setup)
        Try
            Dim runner = DirectCast(domain.CreateInstanceAndUnwrap(GetType(OwnStoreRunner).Assembly.FullName, GetType(OwnStoreRunner).FullName), OwnStoreRunner)
            Return runner.Run(job)
        Finally
            AppDomain.Unload(domain)
            IO.File.Delete(configFile)
        End Try
    End Function

    ''' <summary>An EBT system that sends banking information, the message version the headers need.</summary>
    Public Shared Sub UseEBTSystem(system As WICEBTSystemEnum)
        SystemConfiguration.Current.IsEBTEnabled = True
        SystemConfiguration.Current.WICEBTSystemID = CShort(system)
        SystemConfiguration.Current.MessageVersion = "1.0"
    End Sub
End Class

''' <summary>Outbound EBT batch files whose data step reads every kept record of a kind.</summary>
Public Class OwnStoreBatchFileTests

    Private Class CorporationFileWriter
        Inherits WICCorporationBatchFileProcessor

        Public Function Generate() As MIStoEBTBatchFile
            GenerateData()
            Return BatchData
        End Function
    End Class

    Private Shared Function Keep(Of T As ModelBase)(item As T) As T
        DataServices.InMemoryDataService.Keep(item)
        Return item
    End Function

    Private Shared Function CorporationFile() As String()
        OwnStoreRunner.UseEBTSystem(WICEBTSystemEnum.Auxilium)
        Keep(New State With {.ID = 3601, .Abbreviation = "VA", .Name = "Virginia"})
        Dim office = Keep(New Address With {.StreetAddress1 = "1 Corporate Way", .StreetAddress2 = "", .City = "Richmond", .StateID = 3601, .ZipCode = "23219"})
        Dim phone = Keep(New Phone With {.Number = "8045550100"})
        Dim fax = Keep(New Phone With {.Number = "8045550199"})

        ' a corporation with its own contact, and a vendor with bank information
        Dim grocers = Keep(New VendorParent With {.Name = "Area D Grocers Inc", .MailingAddressID = office.ID, .OfficePhoneID = phone.ID, .OfficeFaxNumberID = fax.ID})
        Dim ann = Keep(New Person With {.FirstName = "Ann", .LastName = "Lee", .MiddleName = "", .EmailAddress = "ann@example.org", .DateOfBirth = #3/7/1980#})
        Keep(New VendorContactPerson With {.VendorParentID = grocers.ID, .PersonID = ann.ID})
        Dim store = Keep(New Vendor With {.Name = "Area D Grocers #1", .VendorParentID = grocers.ID})
        Keep(New VendorBankInfo With {.VendorID = store.ID, .BankName = "First Bank", .BankRoutingNumber = "051000017", .BankAccountNumber = "1234"})

        ' a corporation whose contact is on its store; no fax, no bank information
        Dim corner = Keep(New VendorParent With {.Name = "Area D Corner Market LLC", .MailingAddressID = office.ID, .OfficePhoneID = phone.ID})
        Dim market = Keep(New Vendor With {.Name = "Corner Market", .VendorParentID = corner.ID})
        Dim bob = Keep(New Person With {.FirstName = "Bob", .LastName = "Ray", .MiddleName = "Q"})
        Keep(New VendorContactPerson With {.VendorID = market.ID, .PersonID = bob.ID})

        Using writer As New CorporationFileWriter()
            Dim data = writer.Generate()
            If Not writer.IsSuccessful Then Return {writer.InnerException}
            Dim rows = data.WICCorporationBatchFile.Select(
                Function(r) String.Join("|", r.CorporationID, r.CorporationName, r.CorporationPrimaryPhoneNumber,
                    If(r.IsCorporationSecondaryPhoneNumberNull(), "-", r.CorporationSecondaryPhoneNumber),
                    r.CorporationContactFirstName, r.CorporationContactLastName,
                    If(r.IsCorporationContactMiddleNameNull(), "-", r.CorporationContactMiddleName),
                    If(r.IsCorporationContactEmailAddressNull(), "-", r.CorporationContactEmailAddress),
                    If(r.IsCorporationContactDateOfBirthNull(), "-", r.CorporationContactDateOfBirth),
                    r.CorporationMailingStreetAddressLine1, If(r.IsCorporationMailingStreetAddressLine2Null(), "-", r.CorporationMailingStreetAddressLine2),
                    r.CorporationMailingCity, r.CorporationMailingStateAbbreviation, r.CorporationMailingZipCode,
                    If(r.IsBankNameNull(), "-", r.BankName), If(r.IsABARoutingTransitNumberNull(), "-", r.ABARoutingTransitNumber),
                    If(r.IsBankAccountNumberNull(), "-", r.BankAccountNumber), If(r.IsBankingAccountTypeIDNull(), "-", r.BankingAccountTypeID)))
            Dim header = data.BatchFileHeader.Single()
            Return rows.Concat({String.Join("|", "header", header.MessageType, header.FileSequenceNumber, header.RecordCount, writer.RecordCount)}).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub CorporationFileHasARowPerCorporationWithItsContactAddressPhonesAndBank()
        Dim lines = OwnStoreRunner.RunInOwnStore(AddressOf CorporationFile)
        ' the city comes back in capitals (Address.City); the bank fields and pay flag "1" only where a store has bank information
        Assert.Equal({
            "1|Area D Grocers Inc|8045550100|8045550199|Ann|Lee|-|ann@example.org|1980-03-07|1 Corporate Way|-|RICHMOND|VA|23219|First Bank|051000017|1234|1",
            "2|Area D Corner Market LLC|8045550100|-|Bob|Ray|Q|-|-|1 Corporate Way|-|RICHMOND|VA|23219|-|-|-|-",
            "header|9200|1|2|2"}, lines)
    End Sub

    Private Class ACHPaymentFileWriter
        Inherits RequestACHPaymentBatchFileProcessor

        Public Function Generate() As MIStoEBTBatchFile
            GenerateData()
            Return BatchData
        End Function
    End Class

    Private Shared Function ACHFileForUnknownVendors() As String()
        OwnStoreRunner.UseEBTSystem(WICEBTSystemEnum.Auxilium)
        ' no vendor is kept: a request without a flag is one whose vendor was not found (see the processor)
        DataServices.InMemoryDataService.Keep(
            New EBTACHPaymentRequest With {.PaymentTraceNumber = 3811, .PayorVendorID = "3811", .VendorFlag = Nothing, .BankName = " Payee Bank ",
                .RoutingNumber = "036001808", .AccountNumber = "3811 ", .PaymentEffectiveDate = #6/4/2024#, .CreditDebitIndicator = 1, .PaymentAmount = 5D, .BankingAccountTypeID = 11},
            New EBTACHPaymentRequest With {.PaymentTraceNumber = 3812, .PayorVendorID = "3812", .VendorFlag = "Y", .AccountNumber = Nothing,
                .PaymentEffectiveDate = #6/4/2024#, .PaymentAmount = 6D})
        Using writer As New ACHPaymentFileWriter()
            Dim data = writer.Generate()
            Dim rows = data.RequestACHPayment.Select(Function(r) String.Join("|", r.PaymentTraceNumber, r.VendorID, If(r.IsVendorNameNull(), "-", r.VendorName),
                r.BankName, r.ABARoutingTransitNumber, r.BankAccountNumber))
            Return rows.Concat({writer.IsSuccessful.ToString(), writer.InnerException}).ToArray()
        End Using
    End Function

    ' A payment request whose vendor is not found is written with its own bank information, or skipped without an account
    <Fact>
    Public Sub ACHPaymentRequestOfAnUnknownVendorIsWrittenWithItsOwnBankOrSkipped()
        Dim lines = OwnStoreRunner.RunInOwnStore(AddressOf ACHFileForUnknownVendors)
        Assert.Equal({"3811|3811|-|Payee Bank|036001808|3811", "True", "There are 1 ACH payment records missing Bank Accounts."}, lines)
    End Sub

    ''' <summary>Opens the redemption file reader's protected parsing step to the test.</summary>
    Private Class RedemptionFileReader
        Inherits RedemptionBatchFileProcessor

        Public Function Read(path As String) As String()
            FileName = path
            ' as ProcessMessage does: the header is read and the run recorded first
            If IsFileAlreadyProcessed() Then Return {"skipped", InnerException}
            Dim result = ResponseMessage()
            Dim header = BatchData.BatchConfirmationFileHeader.Single()
            Return {result.ToString(), IsSuccessful.ToString(), CStr(BatchProcessError), RecordCount & "/" & RejectedCount,
                String.Join(",", BatchData.BatchConfirmationRejectedDetail.Select(Function(r) r.OriginalRowCount & ":" & r.FunctionReturnCode)),
                header.MessageType & "|" & header.FileSequenceNumber & "|" & header.RejectedCount, InnerException}
        End Function
    End Class

    Private Shared Function RedemptionFileOfUnknownHouseholds() As String()
        OwnStoreRunner.UseEBTSystem(WICEBTSystemEnum.Auxilium)
        Dim batchFile = IO.Path.GetTempFileName()
        Try
            ' eleven households that no family has
            IO.File.WriteAllText(batchFile,
                "<MIStoEBTBatchFile xmlns=""http://tempuri.org/MIStoEBTBatchFile.xsd""><BatchFileHeader><WICEBTSystemID>5</WICEBTSystemID><MessageType>9700</MessageType><MessageVersion>1.0</MessageVersion>" &
                "<WICStateAgencyID>83</WICStateAgencyID><WICMISSystemID>3</WICMISSystemID><MessageDatetime>2024-06-01T08:00:00</MessageDatetime>" &
                "<FileSequenceNumber>40</FileSequenceNumber><RecordCount>11</RecordCount></BatchFileHeader>" &
                String.Concat(Enumerable.Range(1, 11).Select(Function(i) "<RedemptionTransactionObject><HouseholdID>M40" & i.ToString("00") & "</HouseholdID></RedemptionTransactionObject>")) &
                "</MIStoEBTBatchFile>")
            Using reader As New RedemptionFileReader()
                Return reader.Read(batchFile)
            End Using
        Finally
            IO.File.Delete(batchFile)
        End Try
    End Function

    <Fact>
    Public Sub RedemptionFileWhoseHouseholdsAreUnknownIsRejectedWhole()
        Dim lines = OwnStoreRunner.RunInOwnStore(AddressOf RedemptionFileOfUnknownHouseholds)
        Assert.Equal({"False", "False", CStr(CInt(TormevoBatchProcessErrorEnum.SystemError)), "0/11", "0:1020", "9700|40|11"}, lines.Take(6).ToArray())
        Assert.EndsWith(" XML file contains unmatching households with tormevo database. Check ResponseMessage.xml", lines(6))
    End Sub

End Class
