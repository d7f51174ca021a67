' Exercises more outbound EBT processors, plus the inbound already-processed check, in the same
' private-subclass style as BatchFileTests. WithEBTSystem points the shared configuration at one
' EBT system for a test and restores it afterwards. KeptSubcategory, KeptUpc and ActiveSubcategory
' store linked category, subcategory, UPC and authorization records through the in-memory data
' service so they receive IDs. Each test then generates a data set and checks cleaned text, cut
' codes, formatted dates, defaults, the rows that are left out and the header counts.
' InboundFileChecker shows how an inbound file's header becomes an EBTFile record and how an
' unreadable file is skipped.
Imports System.IO
Imports System.Xml.Linq
Imports Tormevo.Model.Lookup

''' <summary>
''' More EBT batch files, written by the processors' GenerateData into the typed data set
''' MIStoEBTBatchFile. Part of BatchFileTests so that the tests that change the EBT settings
''' run one after another.
''' </summary>
Partial Public Class BatchFileTests

    ''' <summary>Opens a processor's protected generation step to the test.</summary>
    Private Class UpcPluNteFileWriter
        Inherits UpcPluNteBatchFileProcessor

        ''' <summary>
        ''' Runs only GenerateData and returns the filled data set; nothing is written or sent.
        ''' </summary>
        Public Function Generate() As MIStoEBTBatchFile
            GenerateData()
            Return BatchData
        End Function
    End Class

    ''' <summary>Runs the test with the EBT processor set to the given system, then restores the settings.</summary>
    Private Shared Sub WithEBTSystem(system As WICEBTSystemEnum, test As Action)
        ' The Finally restores all three values even if an assertion inside test fails, including
        ' a MessageVersion that was Nothing before.
        Dim settings = SystemConfiguration.Current
        Dim saved = Tuple.Create(settings.IsEBTEnabled, settings.WICEBTSystemID, settings.MessageVersion)
        Try
            settings.IsEBTEnabled = True
            settings.WICEBTSystemID = CShort(system)
            If settings.MessageVersion Is Nothing Then settings.MessageVersion = "1.0"
            test()
        Finally
            settings.IsEBTEnabled = saved.Item1
            settings.WICEBTSystemID = saved.Item2
            settings.MessageVersion = saved.Item3
        End Try
    End Sub

    ''' <summary>A subcategory of a new category code, kept through the in-memory data service for its own ID.</summary>
    Private Shared Function KeptSubcategory(categoryCode As String, subcategoryCode As String) As FoodSubcategory
        ' The category is kept first so the subcategory refers to a category that already has its
        ' ID. The code in the description keeps categories from different tests apart.
        Dim category As New FoodCategory With {.CategoryCode = categoryCode, .Description = "Area D category " & categoryCode}
        DataServices.InMemoryDataService.Keep(category)
        Dim subcategory As New FoodSubcategory With {.FoodCategory = category, .SubcategoryCode = subcategoryCode, .Description = "Area D subcategory"}
        DataServices.InMemoryDataService.Keep(subcategory)
        Return subcategory
    End Function

    ''' <summary>
    ''' The end date is optional. Nothing means no end, and the UPC file then shows 2099-12-31 as
    ''' the deactivation date.
    ''' </summary>
    Private Shared Function KeptUpc(code As String, codeLength As Integer, subcategory As FoodSubcategory, start As Date, [end] As Date?) As UPC
        Dim item As New UPC With {.Code = code, .CodeLength = codeLength, .Description = "Area D item " & code, .FoodSubcategory = subcategory,
            .UpcAuthorization = New UpcAuthorization With {.StartDate = start, .EndDate = [end]}}
        DataServices.InMemoryDataService.Keep(item)
        Return item
    End Function

    ' The UPC/PLU NTE file
    <Fact>
    Public Sub UpcPluNteFileHasAuthorizedItemsWithTheirNTEPerPeerGroup()
        ' Expected dates are built from TormevoDate.Today, so the ends-today and
        ' ended-three-days-ago items stay correct on any run date.
        Dim today = TormevoDate.Today
        Dim peerGroup As New PeerGroup With {.ID = 3501, .Name = "Area D UPC peer group"}
        Dim bread = KeptSubcategory(" 05 ", "0012")
        ' A tier-3 override of 1.2345 for peer group 3501 and the bread subcategory. Item 35012
        ' uses tier 3 with benefit quantity 2, and its NTE is expected as 2.47.
        DataServices.InMemoryDataService.Keep(peerGroup,
            New NTEPrices With {.PeerGroupID = 3501, .FoodSubcategoryID = bread.ID, .PricingTierID = 3, .OverrideNTE = 1.2345D, .NTECycleID = 3501})
        Dim kept = KeptUpc("35012", 8, bread, #1/15/2024#, Nothing)
        kept.Description = "Bread & Rolls, 16oz!"
        kept.BenefitQuantity = 2D
        kept.FoodSubcategoryPricingTierID = 3
        kept.IsPLU = True
        ' ends today: the start moves to the day before
        KeptUpc("35013", 8, bread, today, today)
        ' cash-value fruit: a flat NTE of 1
        KeptUpc("35014", 8, KeptSubcategory("19", "001"), #1/1/2024#, Nothing)
        ' left out: ended 3 days ago; category 99 and 7-digit codes under Solutran; a formula without reconstituted ounces
        KeptUpc("35015", 8, bread, #1/1/2024#, today.AddDays(-3))
        KeptUpc("35016", 8, KeptSubcategory("99", "001"), #1/1/2024#, Nothing)
        KeptUpc("3501700", 7, bread, #1/1/2024#, Nothing)
        KeptUpc("35018", 8, KeptSubcategory("21", "001"), #1/1/2024#, Nothing)

        Dim xmlFile = Path.GetTempFileName()
        Try
            WithEBTSystem(WICEBTSystemEnum.Solutran,
                Sub()
                    Using writer As New UpcPluNteFileWriter()
                        Dim data = writer.Generate()
                        Assert.True(writer.IsSuccessful, writer.InnerException)
                        ' Codes are left-padded with zeros to CodeLength 8, so "35012" becomes
                        ' "00035012". The "000350" prefix selects only this test's items, and the
                        ' expected list confirms that 35015 to 35018 are left out.
                        Dim mine = data.UpcPluNteBatchFile.Where(Function(r) r.UpcPluCode.StartsWith("000350")).ToList()
                        Assert.Equal({"00035012", "00035013", "00035014"}, mine.Select(Function(r) r.UpcPluCode).ToArray())

                        Dim first = mine(0)
                        ' Each run of characters other than letters and digits becomes one space.
                        ' "Bread & Rolls, 16oz!" therefore becomes "Bread Rolls 16oz ", with the
                        ' final "!" leaving a trailing space.
                        Assert.Equal("Bread Rolls 16oz ", first.UpcPluDescription)
                        Assert.Equal("05", first.CategoryCode)
                        ' The kept subcategory code "0012" is cut to three characters, giving
                        ' "001". The category code " 05 " above is trimmed to "05".
                        Assert.Equal("001", first.SubcategoryCode)
                        Assert.Equal(CSByte(1), first.IsPLUFlag)
                        ' ExchangeSize takes the item's BenefitQuantity of 2; PackageSize, never
                        ' set on the item, comes out as 1.
                        Assert.Equal(2D, first.ExchangeSize)
                        Assert.Equal(1D, first.PackageSize)
                        Assert.Equal("2024-01-15", first.EffectiveStartDate)
                        Assert.Equal("2099-12-31", first.DeactivationDate)
                        ' Each peer group price is shown as "id:price" to two places. The only
                        ' entry expected is peer group 3501 at 2.47.
                        Assert.Equal({"3501:2.47"}, first.GetPeerGroupNTEPriceObjectRows().Select(Function(p) p.PeerGroupID & ":" & p.NTEPrice.ToString("0.00")).ToArray())

                        Assert.Equal(today.AddDays(-1).ToString("yyyy-MM-dd"), mine(1).EffectiveStartDate)
                        Assert.Equal(today.ToString("yyyy-MM-dd"), mine(1).DeactivationDate)
                        Assert.Empty(mine(1).GetPeerGroupNTEPriceObjectRows())
                        Assert.Equal(1D, mine(2).GetPeerGroupNTEPriceObjectRows().Single(Function(p) p.PeerGroupID = 3501).NTEPrice)

                        Dim header = data.BatchFileHeader.Single()
                        Assert.Equal("9500", header.MessageType)
                        Assert.Equal(data.UpcPluNteBatchFile.Count, header.RecordCount)
                        Assert.Equal(data.UpcPluNteBatchFile.Count, writer.RecordCount)
                        data.WriteXml(xmlFile)
                    End Using
                End Sub)

            Dim ns As XNamespace = "http://tempuri.org/MIStoEBTBatchFile.xsd"
            ' In the serialized file, the price is a nested PeerGroupNTEPriceObject element whose
            ' NTEPrice text reads "2.47".
            Dim item = XDocument.Load(xmlFile).Root.Elements(ns + "UpcPluNteBatchFile").Single(Function(e) e.Element(ns + "UpcPluCode").Value = "00035012")
            Assert.Equal("2024-01-15", item.Element(ns + "EffectiveStartDate").Value)
            Assert.Equal("2.47", item.Element(ns + "PeerGroupNTEPriceObject").Element(ns + "NTEPrice").Value)
        Finally
            File.Delete(xmlFile)
        End Try
    End Sub

    Private Class ACHPaymentFileWriter
        Inherits RequestACHPaymentBatchFileProcessor

        ''' <summary>
        ''' Runs only GenerateData, so the ACH rows can be checked without a file being sent.
        ''' </summary>
        Public Function Generate() As MIStoEBTBatchFile
            GenerateData()
            Return BatchData
        End Function
    End Class

    ' A corporate request without an account number finds its bank through its corporation, with no vendor
    <Fact>
    Public Sub ACHPaymentFileTakesCorporateBankInfoAndSkipsRequestsWithoutAccount()
        ' The name is longer than the row keeps; the expected VendorName is its first 22
        ' characters, "Area D Corporate Payee".
        Dim parent As New VendorParent With {.Name = "Area D Corporate Payee Name Longer"}
        DataServices.InMemoryDataService.Keep(parent)
        ' The bank values are padded with spaces and are expected trimmed in the row. Request 3801
        ' has flag "N" and an empty account, so its bank is found through the corporation whose ID
        ' is its PayorVendorID. Request 3802 has account "999" but flag "X", and is still left
        ' out.
        DataServices.InMemoryDataService.Keep(
            New CorporateBankInfo With {.VendorParentID = parent.ID, .BankName = " Corp Bank ", .BankRoutingNumber = "036001808 ", .BankAccountNumber = " 3802"},
            New EBTACHPaymentRequest With {.PaymentTraceNumber = 3801, .PayorVendorID = CStr(parent.ID), .VendorFlag = "N", .AccountNumber = "",
                .PaymentEffectiveDate = #6/3/2024#, .CreditDebitIndicator = 1, .PaymentAmount = 12.345D, .DescriptivePurpose = "", .BankingAccountTypeID = 11},
            New EBTACHPaymentRequest With {.PaymentTraceNumber = 3802, .PayorVendorID = "3802", .VendorFlag = "X", .AccountNumber = "999"})

        Using writer As New ACHPaymentFileWriter()
            Dim data = writer.Generate()
            Assert.True(writer.IsSuccessful, writer.InnerException)
            Dim row = data.RequestACHPayment.Single(Function(r) r.PaymentTraceNumber = 3801)
            Assert.Equal(String.Empty, row.VendorID)
            Assert.Equal("Area D Corporate Payee", row.VendorName)
            Assert.Equal("2024-06-03", row.PaymentEffectiveDate)
            ' The amount of 12.345 is expected at two places, 12.35. The empty DescriptivePurpose
            ' is expected as null rather than an empty string.
            Assert.Equal(12.35D, row.PaymentAmount)
            Assert.True(row.IsDescriptivePurposeNull())
            Assert.Equal("Corp Bank|036001808|3802", String.Join("|", row.BankName, row.ABARoutingTransitNumber, row.BankAccountNumber))
            Assert.DoesNotContain(data.RequestACHPayment, Function(r) r.PaymentTraceNumber = 3802)
            ' a request with an unknown flag has no account and is reported as skipped
            Assert.Equal("There are 1 ACH payment records missing Bank Accounts.", writer.InnerException)
            Assert.Equal("9800", data.BatchFileHeader.Single().MessageType)
        End Using
    End Sub

    Private Class CategorySubcategoryFileWriter
        Inherits FoodCategorySubcategoryBatchFileProcessor

        Public Function Generate() As MIStoEBTBatchFile
            GenerateData()
            Return BatchData
        End Function
    End Class

    ''' <summary>A kept subcategory (own category ID) with one authorization timeframe.</summary>
    Private Shared Function ActiveSubcategory(categoryID As Integer, categoryCode As String, categoryDescription As String, start As Date) As FoodSubcategory
        ' The category gets an explicit ID so the cache entry below can be named. ShortDescription
        ' is the literal text "null", which the category test relies on.
        Dim category As New FoodCategory With {.ID = categoryID, .CategoryCode = categoryCode, .Description = categoryDescription}
        Dim subcategory As New FoodSubcategory With {.FoodCategory = category, .SubcategoryCode = "00045", .Description = "Whole milk (gallon)", .ShortDescription = "null",
            .UnitOfMeasure = New UnitOfMeasure With {.Name = "gallon", .ShortName = "gal"}}
        DataServices.InMemoryDataService.Keep(category, subcategory)
        ' The authorization is kept after the subcategory, so subcategory.ID is already assigned
        ' when it is linked.
        DataServices.InMemoryDataService.Keep(New FoodSubcategoryAuthorization With {.FoodSubcategoryID = subcategory.ID, .StartDate = start})
        ' Drops any cached authorization list under this category ID, so a list cached earlier
        ' does not hide the authorization just kept.
        Cache.RemoveList(GetType(FoodSubcategoryAuthorization), categoryID)
        Return subcategory
    End Function

    <Fact>
    Public Sub CategorySubcategoryFileCutsCodesCleansTextAndSuppressesCategory99()
        ' The code " 123 " is expected trimmed and cut to two characters, "12". The category
        ' described by the second call is coded 99 and must not appear in the file.
        Dim milk = ActiveSubcategory(3401, " 123 ", "Milk & Eggs, Dairy!", #2/1/2024#)
        milk.Description = "Area D Whole milk (gallon)"
        ActiveSubcategory(3402, "99", "Area D Other", #2/1/2024#).Description = "Area D suppressed"

        WithEBTSystem(WICEBTSystemEnum.Solutran,
            Sub()
                Using writer As New CategorySubcategoryFileWriter()
                    Dim data = writer.Generate()
                    Assert.True(writer.IsSuccessful, writer.InnerException)
                    ' Single on the "Area D" prefix also proves the category 99 row is absent,
                    ' because its "Area D suppressed" description would match a second time.
                    Dim row = data.CategorySubcategoryBatchFile.Single(Function(r) r.SubcategoryDescription.StartsWith("Area D"))
                    Assert.Equal("12", row.CategoryCode)
                    Assert.Equal("Milk Eggs Dairy ", row.CategoryDescription)
                    ' "00045" is cut to its first three characters, "000".
                    Assert.Equal("000", row.SubcategoryCode)
                    Assert.Equal("Area D Whole milk gallon ", row.SubcategoryDescription)
                    ' a stored "null" short description falls back to the description, cut to 20
                    Assert.Equal("Area D Whole milk ga", row.SubcategoryShortDescription)
                    ' The unit comes from the unit of measure's ShortName, upper-cased from "gal".
                    Assert.Equal("GAL", row.UnitOfMeasure)
                    Assert.Equal("2024-02-01", row.EffectiveStartDate)
                    Assert.Equal("2099-12-31", row.EffectiveEndDate)
                    Assert.Equal(data.CategorySubcategoryBatchFile.Count, data.BatchFileHeader.Single().RecordCount)
                End Using
            End Sub)
    End Sub

    ''' <summary>Opens the inbound processor's file check to the test.</summary>
    Private Class InboundFileChecker
        Inherits CardChangeBatchFileProcessor

        ''' <summary>
        ''' FileName must be set first, because IsFileAlreadyProcessed reads the file named there.
        ''' True means the file is skipped.
        ''' </summary>
        Public Function Skips(path As String) As Boolean
            FileName = path
            Return IsFileAlreadyProcessed()
        End Function

        ''' <summary>
        ''' The EBTFile record built from the inbound file's header. It is Nothing after a file that
        ''' cannot be read.
        ''' </summary>
        Public ReadOnly Property Run As EBTFile
            Get
                Return EBTInterfaceFile
            End Get
        End Property
    End Class

    <Fact>
    Public Sub InboundFileIsRecordedFromItsHeaderAndAnUnreadableOneIsSkipped()
        Dim good = Path.GetTempFileName()
        Dim bad = Path.GetTempFileName()
        Try
            ' The header values written here (system 5, sequence 31, count 2) are the ones the
            ' record is expected to copy.
            File.WriteAllText(good,
                "<MIStoEBTBatchFile xmlns=""http://tempuri.org/MIStoEBTBatchFile.xsd""><BatchFileHeader>" &
                "<WICEBTSystemID>5</WICEBTSystemID><MessageType>9400</MessageType><MessageVersion>1.0</MessageVersion>" &
                "<WICStateAgencyID>83</WICStateAgencyID><WICMISSystemID>3</WICMISSystemID><MessageDatetime>2024-06-01T08:00:00</MessageDatetime>" &
                "<FileSequenceNumber>31</FileSequenceNumber><RecordCount>2</RecordCount></BatchFileHeader></MIStoEBTBatchFile>")
            File.WriteAllText(bad, "not a batch file")

            ' The BatchProcessID given here is expected on the record as ctBatchProcessID.
            Using checker As New InboundFileChecker With {.BatchProcessID = 3101}
                Assert.False(checker.Skips(good))
                Dim run = checker.Run
                ' Only the file name is stored, without its temporary directory.
                Assert.Equal(Path.GetFileName(good), run.EBTFileName)
                Assert.Equal(3101, run.ctBatchProcessID)
                Assert.Equal(31, run.FileSequenceNumber)
                Assert.Equal(2, run.RecordCount)
                Assert.Equal(5, run.WICEBTSystemId)
                Assert.False(run.IsSuccessful.Value)
                ' saved: the ID the service gives back is written onto the record
                Assert.NotEqual(0, run.ID)
                ' an unreadable file read next gets no record, not the one read before
                Assert.True(checker.Skips(bad))
                Assert.Null(checker.Run)
            End Using
            ' A fresh checker reading the unreadable file sets BatchProcessError to 13 and builds
            ' no record.
            Using checker As New InboundFileChecker()
                Assert.True(checker.Skips(bad))
                Assert.Equal(13, checker.BatchProcessError)
                Assert.Null(checker.Run)
            End Using
        Finally
            File.Delete(good)
            File.Delete(bad)
        End Try
    End Sub

End Class
