' Exercises the EBT batch processors through small private subclasses that expose their protected
' steps. CardChangeFileReader points a processor at a temporary XML file, parses it and reads back
' BatchData. FMNPVendorFileWriter and PlainFileWriter run generation, naming and header steps
' without sending anything. Tests that change SystemConfiguration.Current save the values first
' and restore them in a Finally. Test data is added through DataServices.InMemoryDataService.Keep,
' and rows are found by their own codes, so data kept by other tests does not interfere.
Imports System.IO
Imports System.Xml.Linq
Imports Tormevo.Model.Lookup

''' <summary>
''' EBT batch files. Outbound files are built by a processor's GenerateData into the typed
''' data set MIStoEBTBatchFile (src/EbtBatchFileProcessor.vb and its subclasses); inbound files
''' are read from disk by the EbtMessageProcessor subclasses (src/CardChangeBatchFileProcessor.vb).
''' </summary>
Public Class BatchFileTests

    ''' <summary>Opens the processor's protected parsing step to the test.</summary>
    Private Class CardChangeFileReader
        Inherits CardChangeBatchFileProcessor

        ''' <summary>
        ''' FileName must be set before ResponseMessage runs, because that step parses the file
        ''' named there. Its Boolean result is the outcome for the whole file.
        ''' </summary>
        Public Function Read(path As String) As Boolean
            FileName = path
            Return ResponseMessage()
        End Function

        ''' <summary>
        ''' After Read, this holds the parsed CardChangeBatchFile rows plus any
        ''' BatchConfirmationRejectedDetail rows added for rejected rows.
        ''' </summary>
        Public ReadOnly Property Data As MIStoEBTBatchFile
            Get
                Return BatchData
            End Get
        End Property
    End Class

    ''' <summary>Opens the FMNP vendor processor's protected generation step to the test.</summary>
    Private Class FMNPVendorFileWriter
        Inherits FMNPVendorBatchFileProcessor

        ''' <summary>
        ''' Runs only GenerateData, so no file is written or sent. The caller inspects the BatchData
        ''' that GenerateData fills.
        ''' </summary>
        Public Function Generate() As MIStoEBTBatchFile
            GenerateData()
            Return BatchData
        End Function
    End Class

    ''' <summary>A processor whose data step only reports success or failure, to run the base class's steps.</summary>
    Private Class PlainFileWriter
        Inherits EbtBatchFileProcessor

        ''' <summary>
        ''' Set by the test to choose the outcome of GenerateData. Left at its default of False, it
        ''' gives the failing run.
        ''' </summary>
        Public Succeeds As Boolean

        Protected Overrides ReadOnly Property MessageType As String
            Get
                Return "9500"
            End Get
        End Property

        ''' <summary>
        ''' Sets only the outcome fields that the base class's GenerateFile reads afterwards: one
        ''' record on success, none on failure.
        ''' </summary>
        Protected Overrides Sub GenerateData()
            IsSuccessful = Succeeds
            RecordCount = If(Succeeds, 1, 0)
        End Sub

        ''' <summary>
        ''' The names depend on the EBT system in SystemConfiguration.Current at call time. The
        ''' header test shows this call also changes SecureFTP.
        ''' </summary>
        Public Function NameFor(type As BatchProcessType) As String
            Return GetFileNameFormat(type)
        End Function

        ''' <summary>
        ''' The agency ID passed in is "999", yet the test expects the header to carry "83". That
        ''' header field is therefore not copied from the argument.
        ''' </summary>
        Public Function Header() As MIStoEBTBatchFile.BatchFileHeaderRow
            GenerateHeader(8S, "9500", "1.0", "999", 3S, #6/1/2024 8:00:00 AM#, 12, 34)
            Return BatchData.BatchFileHeader(0)
        End Function
    End Class

    <Fact>
    Public Sub CardChangeFileWithIncompleteRowsIsRejectedRowByRow()
        ' Both temporary files exist before the Try, so the Finally can delete them even when an
        ' assertion fails.
        Dim batchFile = Path.GetTempFileName()
        Dim confirmationFile = Path.GetTempFileName()
        Try
            ' Row 1 has nothing but an empty household; row 2 lacks household, card and date.
            File.WriteAllText(batchFile,
                "<MIStoEBTBatchFile xmlns=""http://tempuri.org/MIStoEBTBatchFile.xsd"">" &
                "<CardChangeBatchFile><HouseholdID></HouseholdID></CardChangeBatchFile>" &
                "<CardChangeBatchFile><CardStatusID>2</CardStatusID><CardStatusReasonID>4</CardStatusReasonID></CardChangeBatchFile>" &
                "</MIStoEBTBatchFile>")

            Using reader As New CardChangeFileReader()
                ' A single rejected row is enough to make Read return False with NoMatchFound.
                ' RecordCount still counts both rows read.
                Assert.False(reader.Read(batchFile))
                Assert.False(reader.IsSuccessful)
                Assert.Equal(CInt(BatchError.NoMatchFound), reader.BatchProcessError)
                Assert.Equal(2, reader.RecordCount)

                ' Rejected rows stay in the data set. Elements missing from the XML come back as
                ' an empty household, Date.MinValue and the reason kept as the text "4".
                Assert.Equal(2, reader.Data.CardChangeBatchFile.Count)
                Dim second = reader.Data.CardChangeBatchFile(1)
                Assert.Equal(String.Empty, second.HouseholdID)
                Assert.Equal(2S, second.CardStatusID)
                Assert.Equal("4", second.CardStatusReasonID)
                Assert.Equal(Date.MinValue, second.CardStatusDate)

                ' Each rejection is flattened to "row:code" so that order and completeness can be
                ' checked at once. Row 1 expects five codes and row 2 three, grouped by row. Row
                ' 1's 1403 message quotes '0', a value its XML never contains.
                Dim rejected = reader.Data.BatchConfirmationRejectedDetail.
                    Select(Function(r) r.OriginalRowCount & ":" & r.FunctionReturnCode).ToArray()
                Assert.Equal({"1:1020", "1:1301", "1:1402", "1:1403", "1:1404", "2:1020", "2:1301", "2:1402"}, rejected)
                Assert.Contains("Row 1 had error code 1403, the value in the file was '0'", reader.InnerException)

                ' Writing the data set to disk lets the checks below see the serialized
                ' confirmation, not just the in-memory rows.
                reader.Data.WriteXml(confirmationFile)
            End Using

            Dim ns As XNamespace = "http://tempuri.org/MIStoEBTBatchFile.xsd"
            ' Elements sit in the data set's XML namespace, so every name is qualified with ns; an
            ' unqualified name would match nothing. The eighth element being row 2 with code 1402
            ' shows WriteXml keeps the rejection order.
            Dim details = XDocument.Load(confirmationFile).Root.Elements(ns + "BatchConfirmationRejectedDetail").ToList()
            Assert.Equal(8, details.Count)
            Assert.Equal("2", details(7).Element(ns + "OriginalRowCount").Value)
            Assert.Equal("1402", details(7).Element(ns + "FunctionReturnCode").Value)
        Finally
            File.Delete(batchFile)
            File.Delete(confirmationFile)
        End Try
    End Sub

    <Fact>
    Public Sub CardChangeFileThatCannotBeReadOrHasAnUnknownReasonIsRejected()
        Dim batchFile = Path.GetTempFileName()
        Try
            ' The file breaks off inside its first row.
            File.WriteAllText(batchFile, "<MIStoEBTBatchFile xmlns=""http://tempuri.org/MIStoEBTBatchFile.xsd""><CardChangeBatchFile><HouseholdID>")
            Using reader As New CardChangeFileReader()
                Assert.False(reader.Read(batchFile))
                Assert.False(reader.IsSuccessful)
                Assert.Equal(CInt(BatchError.NoMatchFound), reader.BatchProcessError)
            End Using

            ' A status reason that is not a number is a 1404 rejection of its row.
            File.WriteAllText(batchFile,
                "<MIStoEBTBatchFile xmlns=""http://tempuri.org/MIStoEBTBatchFile.xsd"">" &
                "<CardChangeBatchFile><CardStatusID>2</CardStatusID><CardStatusReasonID>lost</CardStatusReasonID></CardChangeBatchFile>" &
                "</MIStoEBTBatchFile>")
            Using reader As New CardChangeFileReader()
                Assert.False(reader.Read(batchFile))
                Assert.Contains("1:1404", reader.Data.BatchConfirmationRejectedDetail.Select(Function(r) r.OriginalRowCount & ":" & r.FunctionReturnCode))
                Assert.Contains("Row 1 had error code 1404, the value in the file was 'lost'", reader.InnerException)
            End Using
        Finally
            File.Delete(batchFile)
        End Try
    End Sub

    <Fact>
    Public Sub BatchFileIsNamedPerProcessorAndHeaderCarriesTheTIGAgencyCode()
        ' These settings are shared by every test in the process, so the three changed values are
        ' saved here and put back in the Finally.
        Dim settings = SystemConfiguration.Current
        Dim saved = Tuple.Create(settings.IsEBTEnabled, settings.WICEBTSystemID, settings.EBTStateFIPSCode)
        Try
            settings.IsEBTEnabled = True
            settings.WICEBTSystemID = CShort(WICEBTSystemEnum.Auxilium)
            settings.EBTStateFIPSCode = StateFIPSCodeEnum.Virginia
            Using writer As New PlainFileWriter()
                ' Under Auxilium each name is a prefix plus twelve digits. VendorProducts gets an
                ' empty name for this system.
                Assert.Matches("^wicupcplu_\d{12}\.xml$", writer.NameFor(BatchProcessType.UPCNTE))
                Assert.Matches("^wicvencrp_\d{12}\.xml$", writer.NameFor(BatchProcessType.VENDOR_CORP))
                Assert.Equal(String.Empty, writer.NameFor(BatchProcessType.VendorProducts))
                Dim header = writer.Header()
                Assert.Equal("83", header.WICStateAgencyID)
                Assert.Equal("9500", header.MessageType)
                Assert.Equal(12, header.FileSequenceNumber)
                Assert.Equal(34, header.RecordCount)

                ' Switching the system after the writer exists shows that names are worked out on
                ' each call. SecureFTP goes from False to True only once NameFor runs, so naming
                ' also sets the transfer mode.
                settings.WICEBTSystemID = CShort(WICEBTSystemEnum.ACSXerox)
                Assert.False(writer.SecureFTP)
                Assert.Matches("^ACS\.PROD\.UPCNTE\.D\d{12}\.xml$", writer.NameFor(BatchProcessType.UPCNTE))
                Assert.True(writer.SecureFTP)
            End Using
        Finally
            settings.IsEBTEnabled = saved.Item1
            settings.WICEBTSystemID = saved.Item2
            settings.EBTStateFIPSCode = saved.Item3
        End Try
    End Sub

    <Fact>
    Public Sub OnlyASuccessfulFileGoesOnToTheSendStepsUnderTheNextProcessID()
        ' The failed run keeps BatchProcessID at 3005. The successful run below moves it on to
        ' 3006, so only a successful file advances to the next process step.
        Using failed As New PlainFileWriter With {.BatchProcessID = 3005, .FileName = "areaD-failed.xml"}
            failed.GenerateFile()
            Assert.Equal(3005, failed.BatchProcessID)
        End Using
        Using done As New PlainFileWriter With {.Succeeds = True, .BatchProcessID = 3005, .FileName = "areaD-done.xml"}
            done.GenerateFile()
            Assert.Equal(3006, done.BatchProcessID)
        End Using
    End Sub

    <Fact>
    Public Sub FMNPVendorFileMadeForAnEBTSystemIsSentUnderTheFMNPProcess()
        ' The vendor is kept in the in-memory data service that the processor reads from when
        ' generating.
        DataServices.InMemoryDataService.Keep(New FMNPVendorForBatchFile With {.ID = 3321, .WICId = "D33V3", .VendorName = "Hill Farm", .VendorStatusID = "1"})
        ' Sets a message version only when none is configured, leaving an existing value in place.
        If SystemConfiguration.Current.MessageVersion Is Nothing Then SystemConfiguration.Current.MessageVersion = "1.0"
        Using writer As New FMNPVendorBatchFileProcessor(5S, "83")
            writer.GenerateFile()
            ' The next-step rule again: the ID ends one past GenerateEBTFMNPVendorBatchFile after
            ' generation.
            Assert.Equal(BatchProcessEnum.GenerateEBTFMNPVendorBatchFile + 1, writer.BatchProcessID)
        End Using
    End Sub

    <Fact>
    Public Sub FMNPVendorFileHasARowPerVendorWithDefaultsForBlankFields()
        ' One vendor has every address and phone field filled; the other has only ID, name and
        ' status, so its row must take the defaults checked below.
        DataServices.InMemoryDataService.Keep(
            New PeerGroup With {.ID = 3301, .Name = "Area D FMNP peer group"},
            New FMNPVendorForBatchFile With {.ID = 3311, .WICId = "D33V1", .VendorName = "Green Acres", .VendorStatusID = "1",
                .VendorPhysicalStreetAddressLine1 = "1 Farm Road", .VendorPhysicalCity = "Millbrook", .VendorPhysicalStateAbbreviation = "VA",
                .VendorPhysicalZipCode = "24000", .VendorPrimaryPhoneNumber = "5405550101"},
            New FMNPVendorForBatchFile With {.ID = 3312, .WICId = "D33V2", .VendorName = "Blank Fields Farm", .VendorStatusID = "2"})

        If SystemConfiguration.Current.MessageVersion Is Nothing Then SystemConfiguration.Current.MessageVersion = "1.0"
        Using writer As New FMNPVendorFileWriter()
            Dim data = writer.Generate()
            ' Passing InnerException as the message makes a failed run show the processor's own
            ' error text.
            Assert.True(writer.IsSuccessful, writer.InnerException)
            ' Rows are picked by WICId because other tests may have kept vendors in the same data
            ' service.
            Dim first = data.WICVendorBatchFile.Single(Function(r) r.VendorID = "D33V1")
            Dim second = data.WICVendorBatchFile.Single(Function(r) r.VendorID = "D33V2")
            Assert.Equal("Millbrook", first.VendorPhysicalCity)
            ' With only a physical address given, the mailing city is expected to repeat the
            ' physical city.
            Assert.Equal("Millbrook", first.VendorMailingCity)
            Assert.Equal(3301S, first.PeerGroupID)
            Assert.Equal(2S, second.VendorStatusID)
            ' blank fields take the file's defaults, not the previous vendor's values
            Assert.Equal("100 Example Street", second.VendorPhysicalStreetAddressLine1)
            Assert.Equal("Sampleville", second.VendorPhysicalCity)
            Assert.Equal("XX", second.VendorPhysicalStateAbbreviation)
            Assert.Equal("00000", second.VendorPhysicalZipCode)
            Assert.Equal("8888888888", second.VendorPrimaryPhoneNumber)

            Dim header = data.BatchFileHeader.Single()
            Assert.Equal("9100", header.MessageType)
            ' Header count, processor count and row count must all agree, including any rows
            ' produced from other tests' vendors.
            Assert.Equal(writer.RecordCount, header.RecordCount)
            Assert.Equal(data.WICVendorBatchFile.Count, writer.RecordCount)
        End Using
    End Sub

End Class
