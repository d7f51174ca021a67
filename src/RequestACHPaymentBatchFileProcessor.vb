Imports System.IO

Partial Public Class RequestACHPaymentBatchFileProcessor
    Inherits EbtBatchFileProcessor

    Private Const m_MessageType As String = "9400"
    Protected Overrides ReadOnly Property MessageType() As String
        Get
            Return m_MessageType
        End Get
    End Property

#Region "  Constructors  "
    Public Sub New()
        FileName = GetFileNameFormat(DataConstants.EBTBatchFile.BatchGroup.Request_ACH_Payment)
        BatchProcessID = DataConstants.BatchProcessType.Request_ACH_Payment_Process
        BatchGroup = DataConstants.EBTBatchFile.BatchGroup.Request_ACH_Payment

    End Sub

#End Region

#Region "  Overidden Methods"
    ''' <summary>
    ''' Builds one payment row per request, with bank details from the request or from bank records.
    ''' Requests without an account number are counted as skipped, not written.
    ''' </summary>
    Protected Overrides Sub GenerateData()
        Dim controlDataTransactionCount As Integer = 0
        Dim skippedTransactionCount As Integer = 0
        Dim ebtACHPaymentRecords As List(Of EBTACHPaymentRequest) = EBTACHPaymentRequest.GetAllEBTACHPaymentsRequest()
        ' There is no return here. With an empty list the loop does nothing and a header with a
        ' zero count is still written.
        If ebtACHPaymentRecords Is Nothing OrElse ebtACHPaymentRecords.Count = 0 Then
            IsSuccessful = True
            BatchProcessError = DataConstants.EBTBatchFileError.No_Data_To_Process
            InnerException = "There are no ACH payment records to process in the database."
        End If
        Dim batchFileCount As Integer = BatchProcessFileCount.GetBatchProcessFileCount(BatchGroup, SystemConfiguration.Current.WICEBTSystemID)
        ' The next file sequence is one past the files already counted for this group. For
        ' example, 4 earlier files give 5 and none gives 1.
        Dim sequenceNumber As Integer = If(batchFileCount = 0, 1, batchFileCount + 1)

        ' This is read once so every request in the file follows the same setting.
        Dim suppressEBTTransmisionOfCorporateACHPayments As Boolean = SystemConfiguration.Current.SuppressEBTTransmissionOfCorporateACHPayments()

        Try
            For Each EBTACHPayment As EBTACHPaymentRequest In ebtACHPaymentRecords
                ' if Vendor Flag = Y then the Payor Vendor was on the Voucher Extract file but the Vendor_Banking_Info table does not have a PrimaryBankAccountID
                ' if Vendor Flag = Null then Vendor ID was not found in Vendor table (we used the Retailer ID relationship to find the Vendor ID) but the Corporate_Banking_Info table row was found in EBTServices
                ' if Vendor Flag = N then the Vendor ID was found in Corporate_Banking_Info but Vendor_Banking_Info with the VendorID doesn't have a PrimaryBankAccountID

                ' The state wants to send the Bank Account Info whether it is a Vendor or a Corporate Account.
                Dim theVendor As Vendor = Nothing
                Dim theVendorParent As VendorParent = Nothing
                Dim vendorBankName As String = Nothing
                Dim vendorRoutingNumber As String = Nothing
                Dim vendorAccountNumber As String = Nothing

                ' A null flag is handled the same as "Y".
                If EBTACHPayment.VendorFlag Is Nothing OrElse EBTACHPayment.VendorFlag.Equals("Y") Then
                    theVendor = Vendor.GetVendorByWicID(EBTACHPayment.PayorVendorID)
                    ' In VB a string compared "= Nothing" is also true when it is empty, so an
                    ' empty account number goes to the lookup too.
                    If EBTACHPayment.AccountNumber = Nothing Then
                        ' we will need to get the Bank Account from the EBTServices Vendor_Banking_Info table
                        Dim vendorBankInfo As VendorBankInfo = Nothing
                        If theVendor IsNot Nothing Then vendorBankInfo = VendorBankInfo.GetVendorBankInfo(theVendor.ID)

                        ' If the vendor or its bank record is not found, the account stays Nothing
                        ' and the request is skipped below.
                        If Not vendorBankInfo Is Nothing Then
                            vendorBankName = vendorBankInfo.BankName.Trim
                            vendorRoutingNumber = vendorBankInfo.BankRoutingNumber.Trim
                            vendorAccountNumber = vendorBankInfo.BankAccountNumber.Trim
                        End If

                    Else
                        vendorBankName = EBTACHPayment.BankName.Trim
                        vendorRoutingNumber = EBTACHPayment.RoutingNumber.Trim
                        vendorAccountNumber = EBTACHPayment.AccountNumber.Trim
                    End If

                ElseIf EBTACHPayment.VendorFlag.Equals("N") Then
                    ' the CorporateFlag equals zero
                    If suppressEBTTransmisionOfCorporateACHPayments Then
                        ' we will not transmit ACH Pmts for Corporate Vendor to the state
                        Continue For
                    End If
                    ' The Vendor Name comes from the VendorParent and NOT the Vendor
                    theVendorParent = VendorParent.GetVendorParent(Convert.ToInt32(EBTACHPayment.PayorVendorID))
                    ' The same "= Nothing" rule applies, so an empty account number also goes to
                    ' the lookup.
                    If EBTACHPayment.AccountNumber = Nothing Then
                        ' we will need to get the Bank Account from the EBTServices Corporate_Banking_Info table
                        Dim corporateBankInfo As CorporateBankInfo = Nothing
                        corporateBankInfo = CorporateBankInfo.GetCorporateBankInfo(theVendorParent.ID)

                        If Not corporateBankInfo Is Nothing Then
                            vendorBankName = corporateBankInfo.BankName.Trim
                            vendorRoutingNumber = corporateBankInfo.BankRoutingNumber.Trim
                            vendorAccountNumber = corporateBankInfo.BankAccountNumber.Trim
                        End If

                    Else
                        vendorBankName = EBTACHPayment.BankName.Trim
                        vendorRoutingNumber = EBTACHPayment.RoutingNumber.Trim
                        vendorAccountNumber = EBTACHPayment.AccountNumber.Trim
                    End If
                End If

                ' Only requests with an account number are written. A flag other than Nothing, "Y"
                ' or "N" leaves it Nothing, so such a request is counted as missing a bank
                ' account. Suppressed corporate requests land in neither count.
                If Not (vendorAccountNumber Is Nothing) Then
                    Dim ebtPaymentTraceNumber As Integer = EBTACHPayment.PaymentTraceNumber
                    Dim trimmedVendorID As String = String.Empty
                    Dim trimmedCorporateID As String = String.Empty

                    Dim vendorName As String
                    If EBTACHPayment.VendorFlag Is Nothing OrElse EBTACHPayment.VendorFlag.Equals("Y") Then
                        trimmedVendorID = EBTACHPayment.PayorVendorID
                        ' Names are cut to 22 characters, so a 30-character name keeps only its
                        ' first 22.
                        If (Not theVendor Is Nothing) AndAlso Not (theVendor.Name Is Nothing) AndAlso theVendor.Name.Length > 22 Then
                            vendorName = theVendor.Name.Substring(0, 22)
                        Else
                            vendorName = theVendor?.Name
                        End If
                    Else
                        trimmedCorporateID = EBTACHPayment.PayorVendorID

                        If (Not theVendorParent Is Nothing) AndAlso Not (theVendorParent.Name Is Nothing) AndAlso theVendorParent.Name.Length > 22 Then
                            ' the record type for accounts with type 11 can't be longer than 22 characters
                            vendorName = theVendorParent.Name.Substring(0, 22)
                        Else
                            vendorName = theVendorParent.Name
                        End If
                    End If
                    ' The date is written as a four-digit year, then two-digit month and day,
                    ' joined by hyphens.
                    Dim ebtPaymentEffectiveDate As String = EBTACHPayment.PaymentEffectiveDate.ToString("yyyy-MM-dd")
                    Dim ebtCreditDebitIndicator As Short = EBTACHPayment.CreditDebitIndicator
                    ' This rounds to cents, with halves going away from zero: 12.345 gives 12.35
                    ' and -12.345 gives -12.35. The default banker's rounding would give 12.34.
                    Dim ebtPaymentAmount As Decimal = Math.Round(EBTACHPayment.PaymentAmount, 2, System.MidpointRounding.AwayFromZero)
                    ' Empty text is passed as Nothing rather than as an empty string.
                    Dim ebtDescriptivePurpose As String = If(Not String.IsNullOrEmpty(EBTACHPayment.DescriptivePurpose), EBTACHPayment.DescriptivePurpose, Nothing)
                    Dim ebtSystemTraceAuditNumber As String = If(Not String.IsNullOrEmpty(EBTACHPayment.SystemTraceAuditNumber), EBTACHPayment.SystemTraceAuditNumber, Nothing)

                    'for CITI no AchBankAccount of 999  should ever be used.  It allows us to send the corp Bank Acct info in the file if a WIC Vd Specific Bank Acct not found  
                    ' Note: Since all EBT ID processes will be handled by Citibank - they will send us the specific EBT ID as we will as the EBT ID 999.
                    ' If a specific EBT ID has a Bank Account Number then we should use it.
                    Dim ebtAchBankingAccountTypeID As Short = EBTACHPayment.BankingAccountTypeID

                    ' trimmedVendorID stays empty for corporate requests.
                    BatchData.RequestACHPayment.AddRequestACHPaymentRow(ebtPaymentTraceNumber, trimmedVendorID, vendorName, ebtPaymentEffectiveDate, ebtCreditDebitIndicator, ebtPaymentAmount, ebtDescriptivePurpose, ebtSystemTraceAuditNumber, vendorBankName, vendorRoutingNumber, vendorAccountNumber, ebtAchBankingAccountTypeID)
                    ' Only written rows are counted. This count goes into the header and
                    ' RecordCount.
                    controlDataTransactionCount += 1
                Else
                    skippedTransactionCount += 1
                End If
            Next

            ' The header comes after the loop because it carries the final row count.
            GenerateHeader(SystemConfiguration.Current.WICEBTSystemID, "9800", SystemConfiguration.Current.MessageVersion, SystemConfiguration.Current.EBTStateAgencyID(), SystemConfiguration.Current.WICMISSystemID, TormevoDateTime.Now, sequenceNumber, controlDataTransactionCount)
            RecordCount = controlDataTransactionCount
            IsSuccessful = True
        Catch ex As Exception
            IsSuccessful = False
            InnerException = ex.ToString
            BatchProcessError = DataConstants.EBTBatchFileError.Processing_Error
        Finally
            ' This runs after success or failure. Any skipped request replaces the error code and
            ' message, including exception text set by the Catch, but leaves IsSuccessful as it
            ' was.
            If skippedTransactionCount > 0 Then
                InnerException = String.Format("There are {0} ACH payment records missing Bank Accounts.", skippedTransactionCount)
                BatchProcessError = DataConstants.EBTBatchFileError.Processing_Error
            End If
        End Try
    End Sub

#End Region

End Class
