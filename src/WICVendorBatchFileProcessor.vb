' Builds the outgoing WIC vendor batch file. GenerateData selects authorized vendors, plus
' suspended or disqualified vendors whose EBT contract ended within the last 10 days, so that
' their termination is reported once. It then turns each vendor into a row of the
' WICVendorBatchFile table and writes a header with the sequence number and row count. The outcome
' is reported through the inherited IsSuccessful, BatchProcessError and InnerException properties
' rather than by exceptions.
Imports Tormevo.Model.DataServicesFactory

Partial Public Class WICVendorBatchFileProcessor
    Inherits EbtBatchFileProcessor

    Private Const m_MessageType As String = "9400"
    Protected Overrides ReadOnly Property MessageType As String
        Get
            Return m_MessageType
        End Get
    End Property

    ''' <summary>
    ''' Values are 1 to 4 and match the vendor status IDs used in the search filters.
    ''' </summary>
    Public Enum EBTVendorStatus
        [Authorized] = 1
        Suspended
        Disqualified
        NotAuthorized
    End Enum

    ''' <summary>
    ''' Sets the file name, batch process ID and batch group from the vendor batch type.
    ''' </summary>
    Public Sub New()
        FileName = GetFileNameFormat(BatchProcessType.VENDOR)
        BatchProcessID = Lookup.BatchProcessEnum.GenerateEBTWICVendorBatchFile
        BatchGroup = BatchProcessType.VENDOR
    End Sub

    ''' <summary>
    ''' Sets FileName, BatchProcessID and BatchGroup as the parameterless constructor does, then
    ''' the two IDs.
    ''' </summary>
    Public Sub New(ByVal wicebtsystemid As Short, ByVal wicstateagencyid As String)
        Me.New()
        Me.WicEbtSystemID = wicebtsystemid
        Me.WicStateAgencyID = wicstateagencyid
    End Sub

    Protected Overrides Sub GenerateData()
        Dim searchFilter As VendorSearchFilter = VendorSearchFilter.CreateNonPagingFilter()
        ' The first search returns only vendors whose status is Authorized.
        searchFilter.VendorStatusIDs = New List(Of Integer)({EBTVendorStatus.Authorized})

        'get all vendors - incl. Last Date Of Participation.  Looped through below.
        Dim vendorsAuthorizedSearchResults As List(Of VendorSearchResult) = Vendor.SearchVendors(searchFilter)

        'for any contracts that have ended, we need the contract end date to be the same as the LDOP in order to report them as terminated.
        ' So add to vendor list if status is not authorized and EBT Contract end date is greater than 10 days ago (to avoid expired contracts
        '  from being submitted next month.
        searchFilter.VendorStatusIDs = New List(Of Integer)({EBTVendorStatus.Suspended, EBTVendorStatus.Disqualified})
        Dim vendorsNotAuthorizedThatHaveContractEnded As List(Of VendorSearchResult) = Vendor.SearchVendors(searchFilter)

        'we don't need vendors with EBTContractEndDate before x days ago, as any vendors ended X days ago were already retired last iteration
        Dim filteredVendorsNotAuthorizedThatHaveContractEnded As IEnumerable(Of VendorSearchResult) = vendorsNotAuthorizedThatHaveContractEnded.Where(Function(d) d.EBTContractEndDate.HasValue AndAlso
                                                                                                                     d.EBTContractEndDate.Value > TormevoDate.Today.AddDays(-10))


        vendorsAuthorizedSearchResults.MergeRange(filteredVendorsNotAuthorizedThatHaveContractEnded)
        Dim detailCount As Integer = 0
        If vendorsAuthorizedSearchResults IsNot Nothing AndAlso vendorsAuthorizedSearchResults.Any Then
            ' Sorting by ID gives the rows a stable order however the two searches returned them.
            vendorsAuthorizedSearchResults = vendorsAuthorizedSearchResults.OrderBy(Function(d) d.ID).ToList
            detailCount = 0
            Dim previousDetailCount As Integer = BatchProcessFileCount.GetBatchProcessFileCount(BatchGroup, SystemConfiguration.Current.WICEBTSystemID)
            ' Both branches come to the previous count plus one. For example, 0 gives 1 and 5
            ' gives 6. The result is the file sequence number in the header.
            Dim batchFileCount As Integer = If(previousDetailCount = 0, 1, previousDetailCount + 1)

            Try
                For Each vendorResult As VendorSearchResult In vendorsAuthorizedSearchResults
                    Dim wicID As String = String.Empty
                    Dim vendorName As String = String.Empty
                    Dim vendorStatusCode As Int16 = 0
                    Dim contractStartDate As String = String.Empty
                    Dim contractEndDate As String = String.Empty
                    Dim peerGroupCode As Int16 = 0
                    Dim wicSaleMorethan50Perc As Int16 = 0
                    Dim vendorOwnershipTypeCode As Int16 = 0
                    Dim corporationID As String = Nothing
                    Dim phoneNumber As String = String.Empty
                    Dim faxNumber As String = String.Empty
                    Dim firstName As String = String.Empty
                    Dim lastName As String = String.Empty
                    Dim email As String = Nothing
                    Dim dateOfBirth As String = Nothing
                    Dim ssn As String = Nothing
                    Dim physicalAddress1 As String = Nothing
                    Dim physicalAddress2 As String = Nothing
                    Dim physicalCity As String = Nothing
                    Dim physicalState As String = Nothing
                    Dim physicalZip As String = Nothing
                    Dim mailingAddress1 As String = Nothing
                    Dim mailingAddress2 As String = Nothing
                    Dim mailingCity As String = Nothing
                    Dim mailingState As String = Nothing
                    Dim mailingZip As String = Nothing
                    Dim bankName As String = Nothing
                    Dim bankRoutingNumber As String = Nothing
                    Dim bankAccountNumber As String = Nothing
                    Dim bankPaymentCode As String = 1
                    Dim localAgencyCode As String = Nothing


                    ' String.Concat turns a missing WIC ID into an empty string, and every V is
                    ' removed. For example, V1234 becomes 1234.
                    wicID = String.Concat(String.Empty, vendorResult.WicID).Replace("V", String.Empty)
                    vendorName = vendorResult.Name
                    ' Maps status to the EBT code: Authorized gives 1, Suspended gives 3, and
                    ' Disqualified, NotAuthorized or anything else gives 4.
                    Select Case vendorResult.Status
                        Case EBTVendorStatus.Authorized
                            vendorStatusCode = 1
                        Case EBTVendorStatus.Suspended
                            vendorStatusCode = 3
                        Case Else
                            vendorStatusCode = 4

                    End Select
                    If vendorResult.ContractStartDate.HasValue Then contractStartDate = vendorResult.ContractStartDate.ToString("yyyy-MM-dd")
                    If vendorResult.EBTContractEndDate.HasValue Then contractEndDate = vendorResult.EBTContractEndDate.ToString("yyyy-MM-dd")

                    ' A vendor without a peer group is left out of the file and is not counted in
                    ' detailCount.
                    If vendorResult.PeerGroupID Is Nothing Then Continue For
                    peerGroupCode = vendorResult.PeerGroupID
                    wicSaleMorethan50Perc = If((vendorResult.WICSalesMoreThan50Percent), 1, 0)
                    vendorOwnershipTypeCode = If(vendorResult.VendorOwnershipTypeID, 0)
                    ' The corporation ID is the parent vendor ID, and is sent only when a parent
                    ' exists and the configuration does not suppress it.
                    If vendorResult.ParentID IsNot Nothing AndAlso Not SystemConfiguration.Current.SuppressEBTTransmissionOfCorporationID Then corporationID = vendorResult.ParentID
                    Dim ownerVendorFederalTaxId As String = String.Empty
                    ' Uses the parent's federal tax ID when there is a positive parent ID with a
                    ' non-blank tax ID. Otherwise it uses the vendor's own tax ID, with an empty
                    ' string when that is missing.
                    If If(vendorResult.ParentID, 0) > 0 AndAlso Not String.IsNullOrWhiteSpace(vendorResult.ParentFederalTaxID) Then
                        ownerVendorFederalTaxId = vendorResult.ParentFederalTaxID.Trim()
                    Else
                        ownerVendorFederalTaxId = String.Concat(String.Empty, vendorResult.FederalTaxID).Trim()
                    End If

                    ' Contact details are sent only when both names are present. Otherwise the
                    ' names stay empty and email and birth date stay Nothing.
                    If Not String.IsNullOrWhiteSpace(vendorResult.ContactFirstName) AndAlso Not String.IsNullOrWhiteSpace(vendorResult.ContactLastName) Then
                        firstName = vendorResult.ContactFirstName
                        lastName = vendorResult.ContactLastName
                        email = If(String.IsNullOrWhiteSpace(vendorResult.ContactEmailAddress), Nothing, vendorResult.ContactEmailAddress)
                        If vendorResult.ContactDateOfBirth IsNot Nothing Then dateOfBirth = vendorResult.ContactDateOfBirth.ToString("yyyy-MM-dd")
                    End If


                    ' The physical address is filled only when a zip code exists. Otherwise all of
                    ' its parts stay Nothing.
                    If Not String.IsNullOrWhiteSpace(vendorResult.ZipCode) Then
                        physicalAddress1 = vendorResult.Address1
                        physicalAddress2 = If(String.IsNullOrWhiteSpace(vendorResult.Address2), Nothing, vendorResult.Address2)
                        physicalCity = vendorResult.City
                        physicalState = vendorResult.StateAbbreviation
                        physicalZip = vendorResult.ZipCode
                    End If

                    ' Without a mailing zip, the mailing address copies the physical one, which
                    ' may itself be all Nothing.
                    If Not String.IsNullOrWhiteSpace(vendorResult.MailingZipCode) Then
                        mailingAddress1 = vendorResult.MailingAddress1
                        mailingAddress2 = If(String.IsNullOrWhiteSpace(vendorResult.MailingAddress2), Nothing, vendorResult.MailingAddress2)
                        mailingCity = vendorResult.MailingCity
                        mailingState = vendorResult.MailingStateAbbreviation
                        mailingZip = vendorResult.MailingZipCode
                    Else
                        mailingAddress1 = physicalAddress1
                        mailingAddress2 = physicalAddress2
                        mailingCity = physicalCity
                        mailingState = physicalState
                        mailingZip = physicalZip
                    End If

                    ' A blank phone number is sent as ten zeros.
                    phoneNumber = If(String.IsNullOrWhiteSpace(vendorResult.PhoneNumber), "0000000000", vendorResult.PhoneNumber)
                    faxNumber = vendorResult.FaxNumber

                    ' Banking fields are sent only when a bank name exists and the configuration
                    ' allows it. Otherwise all four, including the payment code that defaults to
                    ' 1, are cleared.
                    If Not String.IsNullOrWhiteSpace(vendorResult.BankName) AndAlso Not SystemConfiguration.Current.SuppressEBTTransmissionOfBankingInformation Then
                        bankName = vendorResult.BankName
                        bankRoutingNumber = vendorResult.BankRoutingNumber
                        bankAccountNumber = vendorResult.BankAccountNumber
                    Else
                        bankName = Nothing
                        bankRoutingNumber = Nothing
                        bankAccountNumber = Nothing
                        bankPaymentCode = Nothing
                    End If

                    ' The local agency ID is sent only when it is positive and not suppressed by
                    ' configuration.
                    If If(vendorResult.LocalAgencyID, 0) > 0 AndAlso Not SystemConfiguration.Current.SuppressEBTTransmissionOfLocalAgencyID Then localAgencyCode = vendorResult.LocalAgencyID

                    BatchData.WICVendorBatchFile.AddWICVendorBatchFileRow(wicID, vendorName, vendorStatusCode, contractStartDate, contractEndDate, peerGroupCode, wicSaleMorethan50Perc,
                                                                           vendorOwnershipTypeCode, corporationID, ownerVendorFederalTaxId, phoneNumber,
                                                                           faxNumber, firstName, lastName, Nothing, email, dateOfBirth, physicalAddress1, physicalAddress2,
                                                                           physicalCity, physicalState, physicalZip, mailingAddress1, mailingAddress2,
                                                                           mailingCity, mailingState, mailingZip, bankName, bankRoutingNumber,
                                                                           bankAccountNumber, bankPaymentCode, localAgencyCode)
                    detailCount += 1
                Next
                ' The header is written after the loop, so its count covers only the rows actually
                ' added.
                GenerateHeader(SystemConfiguration.Current.WICEBTSystemID, "9100", SystemConfiguration.Current.MessageVersion, SystemConfiguration.Current.EBTStateAgencyID, SystemConfiguration.Current.WICMISSystemID, TormevoDateTime.Now, batchFileCount, detailCount)
                RecordCount = detailCount
                IsSuccessful = True
            Catch ex As Exception
                IsSuccessful = False
                InnerException = ex.ToString()
                BatchProcessError = 4
            End Try
        Else
            ' No vendors from either search sets error code 7 with an empty exception text.
            IsSuccessful = False
            BatchProcessError = 7
            InnerException = String.Empty

        End If
    End Sub
End Class
