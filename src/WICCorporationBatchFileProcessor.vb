''' <summary>
''' Class to Export WIC Corporation Batch file
''' </summary>
Public Class WICCorporationBatchFileProcessor
    Inherits EbtBatchFileProcessor

#Region "Class Properties"

    ' Message Type
    Const m_MessageType As String = "9400"
    ''' <summary>
    ''' Returns the fixed "9400" constant to the base processor. The header built in GenerateData is
    ''' passed "9200" as a literal and does not read this property.
    ''' </summary>
    Protected Overrides ReadOnly Property MessageType() As String
        Get
            Return m_MessageType
        End Get
    End Property

#End Region

#Region "Class Constructors"

    ''' <summary>
    ''' The parameterless constructor sets the batch options. The overload below chains to it before
    ''' setting the system and state agency IDs.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        ' Set Options
        Me.BatchProcessID = Lookup.BatchProcessEnum.GenerateEBTWICCorporationBatchFile
        ' The file name comes from the same VENDOR_CORP group that is stored in BatchGroup on the
        ' next line.
        Me.FileName = GetFileNameFormat(BatchProcessType.VENDOR_CORP)
        ' GenerateData uses BatchGroup as the key for the batch process file count lookup, so it
        ' must match the group used for the file name.
        Me.BatchGroup = BatchProcessType.VENDOR_CORP

    End Sub


    ''' <summary>
    ''' Sets BatchProcessID, FileName and BatchGroup as the parameterless constructor does, then
    ''' the system and state agency IDs.
    ''' </summary>
    Public Sub New(ByVal wicEbtSystemID As Short, ByVal wicStateAgencyID As String)

        ' Chaining here runs the base constructor and the option setup before the IDs are
        ' assigned.
        Me.New()

        ' Set Options
        Me.WicEbtSystemID = wicEbtSystemID
        Me.WicStateAgencyID = wicStateAgencyID

    End Sub

#End Region

#Region "Class Methods"

    ''' <summary>
    ''' Generate Data for Export file
    ''' </summary>
    Protected Overrides Sub GenerateData()

        ' Counts the rows added to WICCorporationBatchFile. The same value goes into the header
        ' and into RecordCount.
        Dim RecordCounter As Integer = 0

        'We need the Corporatoins and their related Vendors
        Dim _allVendors As List(Of Vendor) = DataServicesFactory.GetVendorDataservice().GetAllVendors()
        ' Every vendor, bank record, parent and contact list is loaded into memory once. All later
        ' matching is done in memory by linear LINQ scans over these lists.
        Dim _allVendorBankInfo As List(Of VendorBankInfo) = DataServicesFactory.GetVendorDataservice().GetAllVendorBankInfo()
        Dim _allVendorParents As List(Of VendorParent) = DataServicesFactory.GetVendorDataservice().GetVendorParentAll()
        Dim _allVendorContactPersons As List(Of VendorContactPerson) = DataServicesFactory.GetVendorDataservice().GetAllVendorContactPersons()

        ' The group join yields exactly one row per vendor parent, even one with no vendors. The
        ' inner join drops vendors that have no bank record. Example: parent P has vendor A with
        ' bank info and vendor B without, so P's VBI holds only A's record.
        Dim _resultList = From _VP In _allVendorParents
                          Group Join _V_VBI In (
                             From _V In _allVendors
                             Join _VBI In _allVendorBankInfo
                             On _V.ID Equals _VBI.VendorID
                             Select New With {_V, _VBI}
                          )
                          On _VP.ID Equals _V_VBI._V.VendorParentID Into Vendor = Group
                          Select New With {_VP, .VBI = (From _Item In Vendor Select _Item._VBI)}

        'Do we have any data?
        If _resultList Is Nothing OrElse _resultList.Count() = 0 Then
            ' An empty result counts as a successful run flagged NODATAFOUND. The method exits
            ' before the header is built and before RecordCount is set.
            Me.IsSuccessful = True
            Me.BatchProcessError = BatchProcessing.BatchProcessError.NODATAFOUND
            Me.InnerException = ""
            Exit Sub
        End If

        ' Generate Batch Process File Count
        Dim processFileCount As Integer = BatchProcessFileCount.GetBatchProcessFileCount(Me.BatchGroup, SystemConfiguration.Current.WICEBTSystemID)
        ' The next file number is one past the stored count. A count of 0 gives 1, and a count of
        ' 5 gives 6.
        Dim nextFileCount As Integer = If(processFileCount = 0, 1, processFileCount + 1)

        ' The Try covers the whole record loop and the header. An exception from any lookup marks
        ' the batch failed instead of propagating.
        Try

            ' Loop through the data and generate records
            For Each _row In _resultList
                ' All fields are declared inside the loop, so each parent starts from Nothing. A
                ' value found for one parent never carries over to the next.
                Dim dtVendorParentID As Integer = 0
                Dim dtCorporationName As String = Nothing
                Dim dtCorpOfficePhone As String = Nothing
                Dim dtCorpFaxNumber As String = Nothing
                Dim dtContactFirstName As String = Nothing
                Dim dtContactLastName As String = Nothing
                Dim dtContactMiddleName As String = Nothing
                Dim dtEmail As String = Nothing
                Dim dtDOB As String = Nothing
                Dim dtAddr1 As String = Nothing
                Dim dtAddr2 As String = Nothing
                Dim dtCity As String = Nothing
                Dim dtState As String = Nothing
                Dim dtZip As String = Nothing
                Dim dtBankname As String = Nothing
                Dim dtRommingNumber As String = Nothing
                Dim dtAcctNumber As String = Nothing
                Dim dtPayAllowed As String = Nothing


                ' Each parent becomes exactly one output row, keyed by the parent's ID.
                dtVendorParentID = _row._VP.ID
                dtCorporationName = _row._VP.Name


                'Contact for Corporation is found in VendorContactPerson by VendorParentID

                Dim _corpContact As VendorContactPerson = (From _Contact In _allVendorContactPersons
                                                           Where _Contact.VendorParentID = _row._VP.ID
                                                           Select _Contact).FirstOrDefault()

                'Contact is usually assigned to a store, a store is a vendor
                'If no assigned contact, check for contact on the vendor
                'If no contact on vendor, check stores for contacts
                '  Info is in VendorContactPerson table, StoreID is VendorID


                If _corpContact IsNot Nothing Then
                    ' This takes the first contact in list order whose VendorParentID matches,
                    ' even if the parent has several.
                    Dim _contactPerson As Person = Person.GetPersonByID(_corpContact.PersonID)
                    dtContactFirstName = _contactPerson.FirstName
                    dtContactLastName = _contactPerson.LastName
                    ' Empty strings are turned into Nothing, so a blank middle name or email is
                    ' written the same way as a missing one.
                    dtContactMiddleName = If(Not String.IsNullOrEmpty(_contactPerson.MiddleName), _contactPerson.MiddleName, Nothing)
                    dtEmail = If(Not String.IsNullOrEmpty(_contactPerson.EmailAddress), _contactPerson.EmailAddress, Nothing)
                    ' The date of birth is written as ISO year-month-day, for example 1980-03-07.
                    ' With no date it stays Nothing.
                    dtDOB = If(_contactPerson.DateOfBirth.HasValue, _contactPerson.DateOfBirth.Value.ToString("yyyy-MM-dd"), Nothing)
                Else
                    'No assigned contact for Corporation, is there a contact on the vendor table?
                    Dim _vendor As Vendor = (From _V In _allVendors
                                             Where _V.VendorParentID = _row._VP.ID
                                             Select _V).FirstOrDefault()

                    ' Only the parent's first vendor in list order is checked. If that vendor has
                    ' no contact, the name, email and date fields stay Nothing and later vendors
                    ' are not tried.
                    If _vendor IsNot Nothing Then
                        Dim _contactAtVendor = (From _Contact In _allVendorContactPersons
                                                 Where _Contact.VendorID = _vendor.ID
                                                 Select _Contact).FirstOrDefault()

                        If _contactAtVendor IsNot Nothing Then
                            ' This is the same field mapping as the corporation contact branch,
                            ' applied to the contact found on the vendor.
                            Dim _contactPerson As Person = Person.GetPersonByID(_contactAtVendor.PersonID)
                            dtContactFirstName = _contactPerson.FirstName
                            dtContactLastName = _contactPerson.LastName
                            dtContactMiddleName = If(Not String.IsNullOrEmpty(_contactPerson.MiddleName), _contactPerson.MiddleName, Nothing)
                            dtEmail = If(Not String.IsNullOrEmpty(_contactPerson.EmailAddress), _contactPerson.EmailAddress, Nothing)
                            dtDOB = If(_contactPerson.DateOfBirth.HasValue, _contactPerson.DateOfBirth.Value.ToString("yyyy-MM-dd"), Nothing)
                        End If
                    Else
                        'No contact on Vendor either....
                        Dim _contactAtVendor = (From _Contact In _allVendorContactPersons
                                                Where _Contact.PersonID <> 0 AndAlso _Contact.VendorParentID = _row._VP.ID
                                                Select _Contact).FirstOrDefault()

                        ' This is reached only when the parent has no vendor at all. It takes the
                        ' first contact linked to this parent with a non-zero PersonID.
                        If _contactAtVendor IsNot Nothing Then
                            Dim _contactPerson As Person = Person.GetPersonByID(_contactAtVendor.PersonID)
                            dtContactFirstName = _contactPerson.FirstName
                            dtContactLastName = _contactPerson.LastName
                            dtContactMiddleName = If(Not String.IsNullOrEmpty(_contactPerson.MiddleName), _contactPerson.MiddleName, Nothing)
                            dtEmail = If(Not String.IsNullOrEmpty(_contactPerson.EmailAddress), _contactPerson.EmailAddress, Nothing)
                            dtDOB = If(_contactPerson.DateOfBirth.HasValue, _contactPerson.DateOfBirth.Value.ToString("yyyy-MM-dd"), Nothing)
                        End If

                    End If
                End If

                'Get Address from Mailing address ID

                Dim _address As Address = Family.GetAddress(_row._VP.MailingAddressID)

                ' If the mailing address is not found, all five address fields stay Nothing.
                If _address IsNot Nothing Then
                    dtAddr1 = _address.StreetAddress1
                    dtAddr2 = If(Not String.IsNullOrEmpty(_address.StreetAddress2), _address.StreetAddress2, Nothing)
                    dtCity = _address.City
                    ' The state is written as its abbreviation, taken from the address's State
                    ' object.
                    dtState = _address.State.Abbreviation
                    dtZip = _address.ZipCode
                End If



                'The Corporation Phone and Fax info is in the OfficePhoneID and the OfficeFaxNumberID fields
                dtCorpOfficePhone = If(_row._VP.OfficePhoneID.HasValue, Phone.GetPhone(_row._VP.OfficePhoneID.Value).Number, Nothing)
                ' Phone and fax are each looked up only when their ID has a value. Otherwise the
                ' field stays Nothing.
                dtCorpFaxNumber = If(_row._VP.OfficeFaxNumberID.HasValue, Phone.GetPhone(_row._VP.OfficeFaxNumberID.Value).Number, Nothing)

                'BankName, Routing, Acct, Paymentindicator

                Dim bankInfo As VendorBankInfo = _row.VBI.FirstOrDefault()

                ' Only the first bank record in the parent's VBI group is used. When the
                ' suppression setting is on, all four banking fields, including the payment
                ' indicator, stay Nothing even if a record exists.
                If bankInfo IsNot Nothing AndAlso Not SystemConfiguration.Current.SuppressEBTTransmissionOfBankingInformation() Then
                    dtBankname = bankInfo.BankName
                    dtRommingNumber = bankInfo.BankRoutingNumber
                    dtAcctNumber = bankInfo.BankAccountNumber
                    ' The payment indicator is "1" only when banking details are actually written.
                    ' In every other case it is left Nothing.
                    dtPayAllowed = "1"

                End If

                ' The arguments are positional, so their order must match the column order of the
                ' WICCorporationBatchFile table.
                BatchData.WICCorporationBatchFile.AddWICCorporationBatchFileRow(dtVendorParentID, dtCorporationName, dtCorpOfficePhone, dtCorpFaxNumber, dtContactFirstName, dtContactLastName, dtContactMiddleName, dtEmail, dtDOB,
                                                                                 dtAddr1, dtAddr2, dtCity, dtState, dtZip, dtBankname, dtRommingNumber, dtAcctNumber, dtPayAllowed)
                ' The counter goes up once per row added. Its final value becomes the record count
                ' passed to the header.
                RecordCounter += 1
            Next

            ' Generate Header Information for the WIC Corporation Batch Process
            Me.GenerateHeader(SystemConfiguration.Current.WICEBTSystemID, "9200", SystemConfiguration.Current.MessageVersion, SystemConfiguration.Current.EBTStateAgencyID(), SystemConfiguration.Current.WICMISSystemID, TormevoDateTime.Now, nextFileCount, RecordCounter)

            ' Record Count
            Me.RecordCount = RecordCounter

            ' Success
            Me.IsSuccessful = True

        Catch ex As Exception
            ' On failure the error text is stored in InnerException. Rows already added to
            ' BatchData before the exception are not removed by this handler.
            Me.IsSuccessful = False
            Me.InnerException = ex.ToString()
            Me.BatchProcessError = Lookup.BatchProcessErrorEnum.UnknownErrorType
        End Try

    End Sub

#End Region

End Class
