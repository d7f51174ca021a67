' Reads a redemption batch XML file into the typed BatchData dataset, checks each redemption
' transaction and its purchase detail rows against reference data, and then either saves the valid
' transactions or reports rejections. ResponseMessage drives the whole run. It first resolves all
' household IDs to state agency IDs in one lookup, then walks every transaction row. Each failed
' check adds a rejection row with a code and, in most cases, an entry in a parallel list of
' offending values. Valid transactions go into either an ordinary list or a farmers market list,
' and the farmers market ones are built through CopyTOFM. Transactions are saved only when at
' least one is valid and no rejection row exists at all; otherwise the rejection rows are turned
' into error text in InnerException.
Imports Tormevo.Utilities.Interfaces
Imports Tormevo.Utilities.Messaging
Imports Tormevo.Utilities.Services


''' <summary>
''' The status members this class assigns (IsSuccessful, BatchProcessError, RecordCount,
''' RejectedCount, BatchRecordCount, InnerException, FileSequenceNumber) and BatchData are not
''' declared in this class.
''' </summary>
Public Class RedemptionBatchFileProcessor
    Inherits EbtMessageProcessor
    ''' <summary>
    ''' Message type passed to GenerateHeaderRecord each time a response header record is produced.
    ''' </summary>
    Private Const m_MessageType = "9700"

    Public Enum CardStatus
        Active = 1
        Inactive = 2
    End Enum

    ''' <summary>
    ''' Tags the run with the EBT redemption file batch group and the FTP retrieval batch process ID
    ''' from Lookup.
    ''' </summary>
    Public Sub New()
        BatchProcessType = Lookup.BatchGroups.RedemptionFileEBT
        BatchProcessID = Lookup.BatchProcessEnum.RetrieveEBTRedemptionFileviaFTP
    End Sub

    ''' <summary>
    ''' Returns True only in two cases: when the transaction table is empty, or when both save calls
    ''' succeed. Every rejection path returns False. IsSuccessful starts as False and is set to True
    ''' only on those same two paths.
    ''' </summary>
    Protected Overrides Function ResponseMessage() As Boolean
        Dim iRowCount As Integer = 0
        IsSuccessful = False
        Dim outValue As Boolean
        ' Load errors are stored in InnerException rather than thrown, so processing continues
        ' with whatever rows the dataset holds. The string array passed to InferXmlSchema names a
        ' namespace that schema inference skips.
        Try
            BatchData.InferXmlSchema(FileName, New String() {"http://tempuri.org/MIStoEBTBatchFile.xsd"})
            BatchData.RedemptionTransactionObject.ReadXml(FileName)
        Catch ex As Exception
            InnerException = ex.ToString()
        End Try
        ' Parallel list of offending values. Each rejection row is normally paired with one entry
        ' here, and the two are matched by position when the error text is built. The per-row
        ' exception handler adds a rejection row with no entry, so the reading loop guards the
        ' index.
        Dim foodlocators As New List(Of String)
        ' FileSequenceNumber comes from the first header row only. When the header table is absent
        ' or empty, it keeps its previous value.
        If BatchData.BatchFileHeader IsNot Nothing AndAlso BatchData.BatchFileHeader.Count > 0 Then
            FileSequenceNumber = BatchData.BatchFileHeader(0).FileSequenceNumber
        End If
        Dim HouseholdIDs As List(Of String)
        ' An empty transaction table skips all validation and goes to the final Else, which
        ' reports success with zero counts.
        If BatchData.RedemptionTransactionObject.Rows.Count <> 0 Then
            ' Distinct household IDs feed one bulk state agency lookup instead of one lookup per
            ' row. The prefix check below is case-sensitive, while the per-row check upper-cases
            ' the ID before testing for M.
            HouseholdIDs = BatchData.RedemptionTransactionObject.Select(Function(_Item) _Item.HouseholdID).Distinct.ToList()
            'For Chp we can directly pass these Ids to Family.GetStateAgencyIDListByFamilyWICID(HouseholdWicIDs)
            For i = 0 To HouseholdIDs.Count - 1
                'as Household ID contains 1st charcter as character code like M
                'For CO the house hold may not start wit M character
                'So, we need to remove the 1st character from the Household ID
                'As they are looking for Int value in line 45 of this Method
                If HouseholdIDs.Item(i).StartsWith("M") Then
                    HouseholdIDs.Item(i) = HouseholdIDs.Item(i).Substring(1)
                Else
                    'Do Nothing
                End If
            Next
            ' Each tuple pairs a household ID with its prefix removed (Item1) with its state
            ' agency ID (Item2). Rows later match on Item1.
            Dim StateAgencyIDList As List(Of Tuple(Of String, Integer)) = Family.GetStateAgencyIDListByFamilyWICID(HouseholdIDs)
            ' The whole file is rejected when the lookup returns Nothing, or when it returns no
            ' matches while more than ten distinct households were asked for. For example, 11
            ' distinct households with zero matches rejects the file here. Ten households with
            ' zero matches continue, and each row falls back on the per-row handling below.
            If StateAgencyIDList Is Nothing OrElse (Not StateAgencyIDList.Any() AndAlso HouseholdIDs.Count > 10) Then
                BatchProcessError = TormevoBatchProcessErrorEnum.SystemError
                IsSuccessful = False
                ' iRowCount is still 0 here, so the single rejection row carries row 0. Every
                ' transaction row in the file is added to RejectedCount.
                BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "1020")
                RecordCount = 0
                InnerException += FileName + " XML file contains unmatching households with tormevo database. Check ResponseMessage.xml"
                RejectedCount += BatchData.RedemptionTransactionObject.Rows.Count
                GenerateHeaderRecord(m_MessageType)
                Return False
            End If
            ' Peer groups, the vendor ID dictionary and the UPC cache are loaded or created once
            ' for the whole file, so each row does only in-memory lookups for them.
            Dim PeerGroupList As List(Of PeerGroup) = PeerGroup.GetAllPeerGroups()
            Dim aVendorIDDic As Dictionary(Of String, Integer) = Vendor.GetVendorIDDictionary()
            ' Maps a trimmed UPC/PLU code to its UPC ID. Only successful lookups are stored, so an
            ' unknown code is looked up again every time it appears.
            Dim itemCache As New Dictionary(Of String, Integer)
            ' Valid transactions are collected here and saved with one call per list after the
            ' loop, never row by row.
            Dim EBTRedmpList As New List(Of EBTRedemptionTransaction)
            Dim FMEbtRedmpList As New List(Of FarmersMarketEBTRedemptionTransaction)
            For Each dr As MIStoEBTBatchFile.RedemptionTransactionObjectRow In BatchData.RedemptionTransactionObject
                Try
                    Dim tempString As String
                    Dim HasRejection As Boolean = False
                    ' One-based position of the row in the file. It is incremented before any
                    ' check, so every rejection row for this transaction records the same
                    ' OriginalRowCount.
                    iRowCount += 1
                    Dim EBTRedmpTxn As New EBTRedemptionTransaction()
                    ' tempString holds the upper-cased household ID, later stripped of a leading
                    ' M. A leading M sets IsFarmersMarketHH, which changes how the vendor is
                    ' resolved and which list the transaction is saved to.
                    tempString = dr.HouseholdID.ToUpper()
                    Dim IsFarmersMarketHH As Boolean = False

                    If tempString.StartsWith("M") Then
                        tempString = tempString.Substring(1)
                        IsFarmersMarketHH = True
                    Else
                        'Do Nothing
                    End If

                    With EBTRedmpTxn
                        ' Matches the stripped ID against the bulk lookup list. When there is no
                        ' match and StateFipsCode is 37, StateAgencyID defaults to 1. For any
                        ' other code it stays at its default, and the row is not rejected for
                        ' this.
                        Dim StateAgencyItem = StateAgencyIDList.Where(Function(_StateAgencyItem) _StateAgencyItem.Item1 = tempString).FirstOrDefault()
                        If StateAgencyItem IsNot Nothing Then
                            .StateAgencyID = StateAgencyItem.Item2
                        Else
                            If (SystemConfiguration.Current.StateFipsCode = 37) Then
                                .StateAgencyID = 1
                            End If
                        End If
                        ' Every new transaction starts with no rejection reason and as
                        ' unreconciled.
                        .lkEBTRejectionReasonID = CInt(Lookup.EBTRejectionReasonEnum.NoRejectionReason)
                        .IsReconciled = False

                        ' Each check below follows the same pattern. On success it sets the field.
                        ' On failure it adds a rejection row with its code, pushes the offending
                        ' value (or an empty string) to foodlocators, and sets HasRejection.
                        ' Checks keep running after a failure, so one row can produce several
                        ' rejection rows.
                        If Not String.IsNullOrEmpty(dr.EBTTransactionID.Trim()) Then

                            .EBTUniqueTransactionID = dr.EBTTransactionID
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8801")
                            foodlocators.Add(String.Empty)
                            HasRejection = True
                        End If

                        ' Comparing a numeric field with Nothing compares it with zero, so a type
                        ' ID of 0 counts as missing. Any nonzero value outside the three known
                        ' types is also rejected with 8802.
                        If dr.RedemptionTransactionTypeID <> Nothing Then
                            Select Case dr.RedemptionTransactionTypeID
                                Case RedemptionTransactionTypeEnum.EBTPurchase
                                    .ctEBTRedemptionTransactionTypeID = CType(EBTRedemptionTransaction.EBTRedemptionTransactionType.Purchase, Integer)
                                Case RedemptionTransactionTypeEnum.EBTVoucher
                                    .ctEBTRedemptionTransactionTypeID = CType(EBTRedemptionTransaction.EBTRedemptionTransactionType.Vauher, Integer)
                                Case RedemptionTransactionTypeEnum.Refund
                                    .ctEBTRedemptionTransactionTypeID = CType(EBTRedemptionTransaction.EBTRedemptionTransactionType.Refund, Integer)
                                Case Else
                                    BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8802")
                                    foodlocators.Add(dr.RedemptionTransactionTypeID.ToString())
                                    HasRejection = True
                            End Select
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8802")
                            foodlocators.Add(dr.RedemptionTransactionTypeID.ToString())
                            HasRejection = True
                        End If
                        ' tempDateTime is reused by every date parse below. Each successful parse
                        ' overwrites it before its value is read.
                        Dim tempDateTime As DateTime
                        If Not String.IsNullOrEmpty(dr.EBTTransactionDatetime.Trim()) AndAlso DateTime.TryParse(dr.EBTTransactionDatetime.Trim(), tempDateTime) Then

                            ' Only the EBT and vendor transaction times pass through
                            ' ConvertFromEBT. The settlement and benefit dates are stored exactly
                            ' as parsed.
                            .EBTTransactionDateTime = TormevoDateTime.ConvertFromEBT(tempDateTime)
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(
                                iRowCount, "8803")
                            If String.IsNullOrEmpty(dr.EBTTransactionDatetime.Trim()) Then
                                foodlocators.Add(String.Empty)
                            Else
                                foodlocators.Add(dr.EBTTransactionDatetime.Trim())
                            End If

                            HasRejection = True
                        End If
                        ' Ordinary households resolve the vendor through the preloaded dictionary,
                        ' keyed by the trimmed file vendor ID. Farmers market households query the
                        ' vendor data service for every row, with no caching. Both kinds of
                        ' failure use code 4038.
                        If Not String.IsNullOrEmpty(dr.VendorID.Trim()) Then
                            If Not IsFarmersMarketHH Then
                                If aVendorIDDic.ContainsKey(dr.VendorID.Trim()) Then
                                    .VendorID = aVendorIDDic.Item(dr.VendorID.Trim())
                                Else
                                    BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "4038")
                                    foodlocators.Add(dr.VendorID.Trim())
                                    HasRejection = True
                                End If
                            Else ' if it is Farmers Market HH
                                Dim FMVendorWICIdHistory As FarmersMarketVendorWICIdHistory = (DataServicesFactory.GetVendorDataservice()).GetFarmersMarketVendorWICIdHistorybyWICId(dr.VendorID.Trim())
                                If FMVendorWICIdHistory IsNot Nothing Then
                                    .VendorID = FMVendorWICIdHistory.FarmersMarketVendorID
                                Else
                                    BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "4038")
                                    foodlocators.Add(dr.VendorID.Trim())
                                    HasRejection = True
                                End If
                            End If
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "4038")
                            foodlocators.Add(String.Empty)
                            HasRejection = True
                        End If
                        If Not String.IsNullOrEmpty(dr.VendorTransactionDatetime.Trim()) AndAlso DateTime.TryParse(dr.VendorTransactionDatetime.Trim(), tempDateTime) Then
                            .VendorTransactionDateTime = TormevoDateTime.ConvertFromEBT(tempDateTime)
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(
                                iRowCount, "8804")
                            If String.IsNullOrEmpty(dr.VendorTransactionDatetime.Trim()) Then
                                foodlocators.Add(String.Empty)
                            Else
                                foodlocators.Add(dr.VendorTransactionDatetime.Trim())
                            End If

                            HasRejection = True
                        End If
                        ' Because the Nothing comparison means zero, the two conditions test the
                        ' same thing. A peer group ID of 0 is rejected with 4040, and so is a
                        ' nonzero ID not found in the preloaded list.
                        If dr.VendorPeerGroupID <> Nothing AndAlso dr.VendorPeerGroupID <> 0 Then
                            Dim VendorPeerGroupID As Integer = CInt(dr.VendorPeerGroupID)
                            Dim PG = PeerGroupList.Where(Function(_PG1) _PG1.ID = VendorPeerGroupID).FirstOrDefault()
                            If PG IsNot Nothing Then
                                .PeerGroupID = PG.ID
                            Else
                                BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "4040") ' invalid data
                                foodlocators.Add(dr.VendorPeerGroupID.ToString)
                                HasRejection = True
                            End If
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "4040")
                            foodlocators.Add(dr.VendorPeerGroupID.ToString)
                            HasRejection = True
                        End If

                        ' The settlement date becomes PaidDate. The ordinary and farmers market
                        ' save paths both carry it, and the farmers market copy keeps it
                        ' unchanged.
                        If Not String.IsNullOrEmpty(dr.SettlementDate.Trim()) AndAlso DateTime.TryParse(dr.SettlementDate.Trim(), tempDateTime) Then
                            .PaidDate = tempDateTime
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8805") ' invalid data
                            If String.IsNullOrEmpty(dr.SettlementDate.Trim()) Then
                                foodlocators.Add(String.Empty)
                            Else
                                foodlocators.Add(dr.SettlementDate.Trim())
                            End If
                            HasRejection = True
                        End If
                        ' **limitation** there is no table for storing IndividualAgencyID so the data is discarded

                        If Not String.IsNullOrEmpty(dr.ForwardingInstitutionID.Trim()) Then
                            ' The forwarding, receiving and acquiring institution IDs and the
                            ' terminal ID are only checked for being non-blank after trimming. The
                            ' value stored is the untrimmed original.
                            .ForwardingInstitutionId = dr.ForwardingInstitutionID
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8807")
                            foodlocators.Add(String.Empty)
                            HasRejection = True
                        End If

                        If Not String.IsNullOrEmpty(dr.ReceivingInstitutionID.Trim()) Then
                            .ReceivingInstitutionId = dr.ReceivingInstitutionID
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8808")
                            foodlocators.Add(String.Empty)
                            HasRejection = True
                        End If

                        If Not String.IsNullOrEmpty(dr.AcquiringInstitutionID.Trim()) Then
                            .AcquiringInstitutionId = dr.AcquiringInstitutionID
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8809")
                            foodlocators.Add(String.Empty)
                            HasRejection = True
                        End If

                        If Not String.IsNullOrEmpty(dr.TerminalID.Trim()) Then
                            .VendorCardTerminalId = dr.TerminalID
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8810")
                            foodlocators.Add(String.Empty)
                            HasRejection = True
                        End If

                        ' Resolves the participant in this order: family by WIC ID, then
                        ' individual by participant ID, then GetIDFromCndsTransactionHistory (only
                        ' when StateFipsCode is 37), then mock participant. A result of 0 means
                        ' not found at each step. On success exactly one of FamilyID, IndividualID
                        ' or MockParticipantID is set.
                        If Not String.IsNullOrEmpty(tempString) Then
                            Try
                                Dim ID As Integer = Family.GetIDByWicID(tempString)

                                If ID <> 0 Then
                                    .FamilyID = ID
                                Else
                                    'first search by individual
                                    Dim IndividualID As Integer = Individual.GetIDByParticipantID(tempString)
                                    If IndividualID = 0 AndAlso SystemConfiguration.Current.StateFipsCode = 37 Then
                                        IndividualID = Individual.GetIDFromCndsTransactionHistory(tempString)
                                    End If
                                    If IndividualID <> 0 Then
                                        .IndividualID = IndividualID
                                    Else
                                        'second search by mock participant
                                        Dim MockParticipantID As Integer = MockParticipant.GetIDByWicID(tempString)
                                        If MockParticipantID <> 0 Then
                                            .MockParticipantID = MockParticipantID
                                        Else
                                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "1020")
                                            foodlocators.Add(tempString)
                                            HasRejection = True
                                        End If
                                    End If
                                End If
                            Catch eFamily As Exception
                                ' Any exception from these lookups is treated as an unmatched
                                ' household, code 1020, and an empty string is recorded instead of
                                ' the ID.
                                BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "1020")
                                foodlocators.Add(String.Empty)
                                HasRejection = True
                            End Try
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "1020")
                            foodlocators.Add(String.Empty)
                            HasRejection = True
                        End If

                        ' BenefitStartDate becomes FirstUseDate, rejected with 2008.
                        ' BenefitEndDate becomes LastUseDate, rejected with 2009.
                        If Not String.IsNullOrEmpty(dr.BenefitStartDate) AndAlso DateTime.TryParse(dr.BenefitStartDate, tempDateTime) Then
                            .FirstUseDate = tempDateTime
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "2008") ' invalid data
                            If String.IsNullOrEmpty(dr.BenefitStartDate.Trim()) Then
                                foodlocators.Add(String.Empty)
                            Else
                                foodlocators.Add(dr.BenefitStartDate.Trim())
                            End If
                            HasRejection = True
                        End If

                        If Not String.IsNullOrEmpty(dr.BenefitEndDate) AndAlso DateTime.TryParse(dr.BenefitEndDate, tempDateTime) Then
                            .LastUseDate = tempDateTime
                            ' The participation month is found from the benefit end date. If no
                            ' month matches, the row is rejected with 2009 even though the date
                            ' itself parsed.
                            Dim objParticipationMonth As ParticipationMonth = ParticipationMonth.GetParticipationMonth(tempDateTime)
                            If objParticipationMonth IsNot Nothing Then
                                .ParticipationMonthID = objParticipationMonth.ID
                            Else
                                BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "2009")
                                foodlocators.Add(dr.BenefitEndDate.Trim())
                                HasRejection = True
                            End If
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "2009")
                            If String.IsNullOrEmpty(dr.BenefitEndDate.Trim()) Then
                                foodlocators.Add(String.Empty)
                            Else
                                foodlocators.Add(dr.BenefitEndDate.Trim())
                            End If
                            HasRejection = True
                        End If

                        ' A value equal to TormevoBatchFileDefaultValueEnum.Number is
                        ' treated as absent. A real amount equal to that value is rejected as
                        ' well.
                        If dr.RequestedAmount <> TormevoBatchFileDefaultValueEnum.Number Then
                            .RequestedAmount = dr.RequestedAmount
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8811")
                            foodlocators.Add(String.Empty)
                            HasRejection = True
                        End If

                        ' The settled amount, NTE adjustments and discount follow the same
                        ' sentinel rule as the requested amount. The settled amount is stored as
                        ' PaidAmount.
                        If dr.SettledAmount <> TormevoBatchFileDefaultValueEnum.Number Then
                            .PaidAmount = dr.SettledAmount
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8812")
                            foodlocators.Add(String.Empty)
                            HasRejection = True
                        End If

                        If dr.TotalNTEAdjustments <> TormevoBatchFileDefaultValueEnum.Number Then
                            .TotalNTEAdjustment = dr.TotalNTEAdjustments
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8813")
                            foodlocators.Add(String.Empty)
                            HasRejection = True
                        End If

                        If dr.DiscountAmount <> TormevoBatchFileDefaultValueEnum.Number Then
                            .DiscountAmount = dr.DiscountAmount
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8814") ' invalid data
                            foodlocators.Add(String.Empty)
                            HasRejection = True
                        End If

                        ' Only the Credit and Debit values pass. IsDebit is the indicator minus
                        ' one converted to Boolean: a difference of zero gives False and any
                        ' nonzero difference gives True.
                        If dr.CreditDebitIndicator = CreditDebitIndicator.Credit Or dr.CreditDebitIndicator = CreditDebitIndicator.Debit Then
                            .IsDebit = CType(dr.CreditDebitIndicator - 1, Boolean)
                        Else
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "2007") ' invalid data
                            foodlocators.Add(dr.CreditDebitIndicator.ToString)
                            HasRejection = True
                        End If

                        ' A missing or unknown card number adds a 1301 rejection row and a value,
                        ' but does not set HasRejection, so the transaction can still reach a save
                        ' list. The rejection row still counts at the end, where any rejection row
                        ' stops the whole save.
                        If Not String.IsNullOrEmpty(dr.EBTCardNumber.Trim()) Then
                            Dim Chkitem As Item = Item.GetItemByProductType(dr.EBTCardNumber, ProductTypes.EBTCard)
                            If Chkitem IsNot Nothing Then
                                .EBTCardInventoryItemID = Chkitem.ID
                            Else
                                BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "1301")
                                foodlocators.Add(dr.EBTCardNumber.Trim())
                            End If
                        Else
                            .EBTCardInventoryItemID = Nothing
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "1301")
                            foodlocators.Add(String.Empty)
                        End If

                        ' Purchase detail rows are this transaction's child rows in the typed
                        ' dataset. A transaction with none ends the whole run at once.
                        If dr.GetPurchaseDetailObjectRows.Count() <> 0 Then ' if the transanciton dosent contains any purchase detail then it should result in rejection.
                            Dim PurchaseDetailLst As New List(Of EBTRedemptionTransactionDetail)
                            For Each PDrow As MIStoEBTBatchFile.PurchaseDetailObjectRow In dr.GetPurchaseDetailObjectRows
                                ' Detail checks follow the same rejection pattern but record into
                                ' HasPurchaseDetailRejection. Their rejection rows carry the
                                ' parent transaction's row number, so detail failures are reported
                                ' against that row.
                                Dim HasPurchaseDetailRejection As Boolean = False
                                Dim EBTRedmpDetailTxn = New EBTRedemptionTransactionDetail()
                                With EBTRedmpDetailTxn
                                    Dim UPCID As Integer = 0
                                    If Not String.IsNullOrEmpty(PDrow.UpcPluCode.Trim()) Then
                                        ' Example: a code first resolved to UPC ID 77 is cached on
                                        ' first sight, so a later detail with the same trimmed
                                        ' code gets 77 without calling GetUPCIDByCode. The lookup
                                        ' itself receives the untrimmed code, while the cache key
                                        ' is trimmed.
                                        If (itemCache.ContainsKey(PDrow.UpcPluCode.Trim())) Then
                                            .UPCID = CInt(itemCache.Item(PDrow.UpcPluCode.Trim()))
                                        Else
                                            UPCID = UPC.GetUPCIDByCode(PDrow.UpcPluCode)
                                            If UPCID <> 0 Then
                                                .UPCID = UPCID
                                                itemCache.Add(PDrow.UpcPluCode.Trim(), UPCID)
                                            Else
                                                BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8101")
                                                foodlocators.Add(PDrow.UpcPluCode.Trim())
                                                HasPurchaseDetailRejection = True
                                            End If
                                        End If
                                    Else
                                        BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8101")
                                        foodlocators.Add(String.Empty)
                                        HasPurchaseDetailRejection = True
                                    End If

                                    If PDrow.RequestedPurchaseDetailAmount <> TormevoBatchFileDefaultValueEnum.Number Then
                                        .RequestedPurchaseAmount = PDrow.RequestedPurchaseDetailAmount
                                    Else
                                        BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8815")
                                        foodlocators.Add(String.Empty)
                                        HasPurchaseDetailRejection = True
                                    End If

                                    ' The category code maps to a category ID, and the subcategory
                                    ' is looked up within that category; a result of 0 rejects
                                    ' with 8817. Both codes must be non-empty, otherwise the
                                    ' detail is rejected with an empty value.
                                    If Not String.IsNullOrEmpty(PDrow.UPCCategoryCode) AndAlso Not String.IsNullOrEmpty(PDrow.UPCSubcategoryCode) Then
                                        Dim FoodCategoryID As Integer = FoodCategory.GetFoodCategoryID(PDrow.UPCCategoryCode)
                                        Dim FoodSubcategoryID As Integer = FoodSubcategory.GetFoodsubcategoryID(FoodCategoryID, PDrow.UPCSubcategoryCode)
                                        If FoodSubcategoryID <> 0 Then
                                            .RequestedFoodSubcategoryID = FoodSubcategoryID
                                        Else
                                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8817")
                                            foodlocators.Add(PDrow.UPCSubcategoryCode)
                                            HasPurchaseDetailRejection = True
                                        End If
                                    Else
                                        BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8817")
                                        foodlocators.Add(String.Empty)
                                        HasPurchaseDetailRejection = True
                                    End If

                                    If PDrow.RequestedQuantity <> TormevoBatchFileDefaultValueEnum.Number Then
                                        .RequestedQuantity = PDrow.RequestedQuantity
                                    Else
                                        BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8818")
                                        foodlocators.Add(String.Empty)
                                        HasPurchaseDetailRejection = True
                                    End If

                                    ' BenefitUnitDescription depends on the subcategory resolved
                                    ' just above. When that lookup was rejected, the field is an
                                    ' empty string rather than left unset.
                                    If .RequestedFoodSubcategoryID > 0 Then
                                        Dim Foodsubcategoryinf As FoodSubcategory = FoodSubcategory.GetFoodSubcategory(.RequestedFoodSubcategoryID)
                                        If Foodsubcategoryinf IsNot Nothing Then
                                            .BenefitUnitDescription = Foodsubcategoryinf.GetUnitOfMeasureByCategoryCode
                                        Else
                                            .BenefitUnitDescription = ""
                                        End If
                                    Else
                                        .BenefitUnitDescription = ""
                                    End If

                                    ' Exchange size treats zero as missing. The amounts and
                                    ' quantities use the TormevoBatchFileDefaultValueEnum.Number
                                    ' sentinel instead.
                                    If PDrow.ExchangeSize <> 0 Then
                                        .ExchangeSize = PDrow.ExchangeSize
                                    Else
                                        BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8106")
                                        foodlocators.Add(String.Empty)
                                        HasPurchaseDetailRejection = True
                                    End If

                                    If PDrow.PaidAmount <> TormevoBatchFileDefaultValueEnum.Number Then
                                        .PaidAmount = PDrow.PaidAmount
                                    Else
                                        BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8819")
                                        foodlocators.Add(String.Empty)
                                        HasPurchaseDetailRejection = True
                                    End If

                                    ' The benefit category and subcategory resolve the same way as
                                    ' the requested ones, into BenefitFoodSubcategoryID, with code
                                    ' 8821.
                                    If Not String.IsNullOrEmpty(PDrow.BenefitCategoryCode) AndAlso Not String.IsNullOrEmpty(PDrow.BenefitSubcategoryCode) Then

                                        Dim FoodCategoryID As Integer = FoodCategory.GetFoodCategoryID(PDrow.BenefitCategoryCode)
                                        Dim FoodSubcategoryID As Integer = FoodSubcategory.GetFoodsubcategoryID(FoodCategoryID, PDrow.BenefitSubcategoryCode)
                                        If FoodSubcategoryID <> 0 Then
                                            .BenefitFoodSubcategoryID = FoodSubcategoryID
                                        Else
                                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8821") 'Invalid Benefit SubCategory
                                            foodlocators.Add(PDrow.BenefitSubcategoryCode)
                                            HasPurchaseDetailRejection = True
                                        End If
                                    Else
                                        BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8821") 'Invalid Benefit SubCategory
                                        foodlocators.Add(String.Empty)
                                        HasPurchaseDetailRejection = True
                                    End If

                                    ' The file's ApprovedQuantity is stored as PaidQuantity.
                                    If PDrow.ApprovedQuantity <> TormevoBatchFileDefaultValueEnum.Number Then
                                        .PaidQuantity = PDrow.ApprovedQuantity
                                    Else
                                        BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(iRowCount, "8822")
                                        foodlocators.Add(String.Empty)
                                        HasPurchaseDetailRejection = True
                                    End If

                                End With

                                ' A rejected detail is left out of the list. That makes the count
                                ' check before saving fail, so the whole transaction is dropped.
                                If Not HasPurchaseDetailRejection Then PurchaseDetailLst.Add(EBTRedmpDetailTxn)

                            Next

                            ' The details list is assigned only when at least one detail passed
                            ' every check.
                            If PurchaseDetailLst.Count <> 0 Then .EBTRedemptionTransactionDetails = PurchaseDetailLst
                        Else ' no row in purchase tables
                            ' Row number 1 is used here rather than iRowCount. Return exits from
                            ' inside the loop, so later rows are never examined, nothing collected
                            ' so far is saved, and GenerateHeaderRecord is not called.
                            BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(1, "9999")
                            SetErrorValues()
                            Return False
                        End If
                        ' A transaction is kept only when no header check failed and every
                        ' purchase detail row passed. For example, with 3 detail rows and 1
                        ' rejected, 2 remain in the list; 2 differs from 3, so the transaction is
                        ' dropped. The card-number check plays no part in this condition.
                        If Not HasRejection AndAlso EBTRedmpTxn.EBTRedemptionTransactionDetails.Count <> 0 AndAlso EBTRedmpTxn.EBTRedemptionTransactionDetails.Count = dr.GetPurchaseDetailObjectRows().Length Then
                            'The above condition will ensure that any rejected rows will not be created in DB,
                            'In MIStoEBT Batch File , if any of the purchases detail of a transaction is not valid, the whole transaction will be rejected, 
                            'till then we lost the number of purchases informattion

                            'Additionally, As part of redesign, if it is a Farmers Market Household,
                            ' write it to FarmersMarkerEBTRedemptionTransaction and update the FoodInstruments' Pending status
                            'else to traditional EBTRedemptionTransaction
                            If IsFarmersMarketHH Then
                                'Write it to FarmersMarkerEBTRedemptionTransaction and update the FoodInstruments' Pending status
                                ' the code was rewritten for Local Farmers Markets
                                Dim FMEbtRedmpTxn As FarmersMarketEBTRedemptionTransaction = New FarmersMarketEBTRedemptionTransaction
                                ' CopyTOFM builds the farmers market transaction from the
                                ' validated ordinary one, which is then not added to EBTRedmpList.
                                CopyTOFM(EBTRedmpTxn, FMEbtRedmpTxn)

                                FMEbtRedmpList.Add(FMEbtRedmpTxn)

                                Dim ObjfoodDataService As IFoodDataService = DataServicesFactory.GetFoodDataService()
                                ' The EBA number and food instrument lookups use the raw file
                                ' household ID, including its M prefix, not the stripped
                                ' tempString.
                                Dim objEBAList As List(Of FarmersMarketEBANumber) = ObjfoodDataService.GetFarmersMarketEBANumber(Nothing, Nothing, Nothing, dr.HouseholdID)
                                If objEBAList.Count > 0 Then

                                    Dim FmFoodInstruments As List(Of FarmersMarketFoodInstrument) = DataServicesFactory.GetFoodDataService().GetFarmersMarketFoodInstrumentsEBTByEBANumber(dr.HouseholdID, Nothing)

                                    ' Only instruments in Issued status are selected; all others
                                    ' keep their current status.
                                    Dim FmFoodInstrumentsDeliveredList As List(Of FarmersMarketFoodInstrument) = FmFoodInstruments.Where(Function(x) x.FICreationStatusID = CInt(Lookup.FICreationStatusEnum.Issued)).ToList()

                                    ' Only instruments in Issued (delivered) status are changed.
                                    ' If PaidDate is after ExpirationDate, the status is
                                    ' RedeemedAfterExpiration. If PaidDate is after LastUseDate
                                    ' but not after ExpirationDate, it is RedeemedAfterLDTS, left
                                    ' for reconciliation. Otherwise it is Redeemed. For example,
                                    ' with LastUseDate on day 10 and ExpirationDate on day 20:
                                    ' paid on day 15 gives RedeemedAfterLDTS, day 25 gives
                                    ' RedeemedAfterExpiration, and day 5 gives Redeemed.
                                    For Each fmFoodInstrument As FarmersMarketFoodInstrument In FmFoodInstrumentsDeliveredList
                                        If fmFoodInstrument.PaidDate > fmFoodInstrument.ExpirationDate Then
                                            fmFoodInstrument.FICreationStatusID = CInt(Lookup.FICreationStatusEnum.RedeemedAfterExpiration)
                                            '' Set Expired Status
                                        ElseIf fmFoodInstrument.PaidDate > fmFoodInstrument.LastUseDate AndAlso fmFoodInstrument.PaidDate <= fmFoodInstrument.ExpirationDate Then
                                            fmFoodInstrument.FICreationStatusID = CInt(Lookup.FICreationStatusEnum.RedeemedAfterLDTS)
                                            ' this is this scenario it could result when the vendor submits a redmeption without the all the food instruments delivered , This make it available for reconcilliation
                                        Else
                                            fmFoodInstrument.FICreationStatusID = CInt(Lookup.FICreationStatusEnum.Redeemed)
                                            'set redeemed 
                                        End If
                                        ' Each instrument is saved immediately, inside the row
                                        ' loop and before the end-of-file decision. These status
                                        ' updates persist even when the batch later finds
                                        ' rejection rows and saves no transactions.
                                        DataServicesFactory.GetFoodDataService().SaveorUpdateFarmersMarketFoodInstrument(fmFoodInstrument)

                                    Next
                                End If

                            Else
                                EBTRedmpList.Add(EBTRedmpTxn)
                            End If


                        End If

                    End With


                Catch ex As Exception
                    ' An unexpected exception on a row marks the run as a validation error and
                    ' adds a 9999 rejection at row 1. The loop then continues with the next row.
                    ' No foodlocators entry is added here.
                    SetErrorValues()
                    BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(1, "9999")
                    InnerException += " " + ex.ToString()

                End Try
            Next
            ' Or evaluates both sides. The branch runs when either list holds at least one valid
            ' transaction.
            If EBTRedmpList.Count <> 0 Or FMEbtRedmpList.Count <> 0 Then
                ' RejectedCount counts rejection rows, not rejected transactions. For example, a
                ' row with a blank vendor ID and an unparseable settlement date contributes 2.
                RejectedCount = BatchData.BatchConfirmationRejectedDetail.Count
                ' BatchRecordCount accumulates across calls, while RecordCount is set to this
                ' file's row count.
                BatchRecordCount += iRowCount
                RecordCount = iRowCount
                ' The header record is generated before the input tables are cleared in either
                ' branch below.
                GenerateHeaderRecord(m_MessageType)

                ' Any rejection row at all blocks the save of every valid transaction in the file.
                If RejectedCount > 0 Then
                    BatchData.PurchaseDetailObject.Clear()
                    BatchData.RedemptionTransactionObject.Clear()
                    SetErrorValues()
                    InnerException += FileName + " XML file was processed with errors. Check the Response Message file for the details."
                    ' Builds one line per rejection row and appends the foodlocators value at the
                    ' same position when one exists.
                    Dim count As Integer = 0
                    For Each dr As MIStoEBTBatchFile.BatchConfirmationRejectedDetailRow In BatchData.BatchConfirmationRejectedDetail
                        InnerException += vbCrLf & " Row " & dr.OriginalRowCount & " had error code " & dr.FunctionReturnCode
                        If foodlocators.Count > count Then

                            InnerException += ", the value in the file was " + "'" + foodlocators(count) + "'"
                        End If
                        count += 1
                    Next
                    outValue = False
                Else
                    ' Both lists are saved even when one is empty. Each call returns a success
                    ' flag and a message.
                    Dim retValue As Tuple(Of Boolean, String) = DataServicesFactory.GetFoodDataService().SaveEBTRedemptionTransaction(EBTRedmpList)
                    Dim FMRetValue As Tuple(Of Boolean, String) = DataServicesFactory.GetFoodDataService().SaveFMRedemptionTransaction(FMEbtRedmpList)
                    BatchData.PurchaseDetailObject.Clear()
                    BatchData.RedemptionTransactionObject.Clear()
                    Dim rowCnt As Integer = BatchData.RedemptionTransactionObject.Rows.Count()

                    ' Success requires both saves to report True. Otherwise their messages are
                    ' appended to InnerException and the run is marked as an SQL insert error.
                    If (retValue.Item1 And FMRetValue.Item1) Then

                        IsSuccessful = True
                        outValue = True
                    Else
                        BatchProcessError = TormevoBatchProcessErrorEnum.SQLInsertError
                        IsSuccessful = False
                        InnerException += " " + retValue.Item2 + " " + FMRetValue.Item2
                        outValue = False
                    End If
                End If
            Else
                ' No valid transaction was collected. If rejection rows exist, they are listed
                ' without values as a validation error. Otherwise a single 9999 rejection is added
                ' and the run is marked as a system error.
                If BatchData.BatchConfirmationRejectedDetail.Count > 0 Then
                    RecordCount = 0
                    RejectedCount = BatchData.BatchConfirmationRejectedDetail.Count
                    For Each dr As MIStoEBTBatchFile.BatchConfirmationRejectedDetailRow In BatchData.BatchConfirmationRejectedDetail
                        InnerException += vbCrLf & " Row " & dr.OriginalRowCount & " had error code " & dr.FunctionReturnCode

                    Next

                    BatchProcessError = TormevoBatchProcessErrorEnum.ValidationError

                Else

                    RecordCount = 0
                    RejectedCount = 0
                    InnerException += FileName + " XML file contains unmatching data with tormevo database."
                    BatchProcessError = TormevoBatchProcessErrorEnum.SystemError
                    BatchData.BatchConfirmationRejectedDetail.AddBatchConfirmationRejectedDetailRow(1,
                                                                                                    "9999")
                End If
                IsSuccessful = False
                GenerateHeaderRecord(m_MessageType)
                Return False
            End If
        Else
            ' An empty transaction table ends the run as successful with zero counts and no header
            ' record, while BatchProcessError is set to SystemError.
            BatchProcessError = TormevoBatchProcessErrorEnum.SystemError
            IsSuccessful = True
            RecordCount = 0
            RejectedCount = 0
            Return True
        End If
        ' Returns the result chosen by the save branch; it is True only after both saves succeed.
        Return outValue
    End Function

    ''' <summary>
    ''' Marks the run as a failed validation. It is used on the 9999 paths and for batches that have
    ''' rejection rows.
    ''' </summary>
    Private Sub SetErrorValues()
        BatchProcessError = TormevoBatchProcessErrorEnum.ValidationError
        IsSuccessful = False
    End Sub
    ''' <summary>
    ''' Copies every header field from the validated ordinary transaction into the farmers market
    ''' one, storing VendorID as FarmersMarketVendorID, and rebuilds the detail list from the
    ''' ordinary details.
    ''' </summary>
    Private Sub CopyTOFM(ByVal RedemptionTxn As EBTRedemptionTransaction, ByRef FMTxn As FarmersMarketEBTRedemptionTransaction)

        FMTxn.PeerGroupID = RedemptionTxn.PeerGroupID
        FMTxn.AcquiringInstitutionId = RedemptionTxn.AcquiringInstitutionId
        FMTxn.ctEBTRedemptionTransactionTypeID = RedemptionTxn.ctEBTRedemptionTransactionTypeID
        FMTxn.DiscountAmount = RedemptionTxn.DiscountAmount
        FMTxn.EBTCardInventoryItemID = RedemptionTxn.EBTCardInventoryItemID
        FMTxn.EBTTransactionDateTime = RedemptionTxn.EBTTransactionDateTime
        FMTxn.EBTUniqueTransactionID = RedemptionTxn.EBTUniqueTransactionID
        FMTxn.FamilyID = RedemptionTxn.FamilyID
        FMTxn.FamilyWicID = RedemptionTxn.FamilyWicID
        FMTxn.FirstUseDate = RedemptionTxn.FirstUseDate
        FMTxn.ForwardingInstitutionId = RedemptionTxn.ForwardingInstitutionId
        FMTxn.IndividualID = RedemptionTxn.IndividualID
        FMTxn.IsDebit = RedemptionTxn.IsDebit
        FMTxn.IsReconciled = RedemptionTxn.IsReconciled
        FMTxn.lkEBTRejectionReasonID = RedemptionTxn.lkEBTRejectionReasonID
        FMTxn.LastUseDate = RedemptionTxn.LastUseDate
        FMTxn.MockParticipantID = RedemptionTxn.MockParticipantID
        FMTxn.NTEAvg = RedemptionTxn.NTEAvg
        FMTxn.NTEMax = RedemptionTxn.NTEMax
        FMTxn.PaidAmount = RedemptionTxn.PaidAmount
        FMTxn.PaidDate = RedemptionTxn.PaidDate
        FMTxn.ReceivingInstitutionId = RedemptionTxn.ReceivingInstitutionId
        FMTxn.RequestedAmount = RedemptionTxn.RequestedAmount
        FMTxn.StateAgencyID = RedemptionTxn.StateAgencyID
        FMTxn.TotalNTEAdjustment = RedemptionTxn.TotalNTEAdjustment
        FMTxn.VendorCardTerminalId = RedemptionTxn.VendorCardTerminalId
        FMTxn.FarmersMarketVendorID = RedemptionTxn.VendorID
        FMTxn.VendorTransactionDateTime = RedemptionTxn.VendorTransactionDateTime
        FMTxn.VendorWicId = RedemptionTxn.VendorWicId
        ' The redemption period ID is not taken from the source transaction; it is fixed at 1.
        FMTxn.FarmersMarketRedemptionPeriodID = 1

        ' A new list is created on each call, so any details already on FMTxn are replaced. The
        ' loop needs the source to have a details list; the caller provides one by keeping only
        ' transactions whose detail count matched the file.
        FMTxn.FarmersMarketEBTRedemptionTransactionDetails = New List(Of FarmersMarketEBTRedemptionTransactionDetail)

        For Each redmpDetail As EBTRedemptionTransactionDetail In RedemptionTxn.EBTRedemptionTransactionDetails

            Dim FMRedmpDetail As FarmersMarketEBTRedemptionTransactionDetail = New FarmersMarketEBTRedemptionTransactionDetail

            FMRedmpDetail.BenefitFoodSubcategoryID = redmpDetail.BenefitFoodSubcategoryID
            FMRedmpDetail.BenefitUnitDescription = redmpDetail.BenefitUnitDescription
            FMRedmpDetail.ExchangeSize = redmpDetail.ExchangeSize
            FMRedmpDetail.PaidAmount = redmpDetail.PaidAmount
            FMRedmpDetail.PaidQuantity = redmpDetail.PaidQuantity
            FMRedmpDetail.UPCID = redmpDetail.UPCID
            FMRedmpDetail.RequestedFoodSubcategoryID = redmpDetail.RequestedFoodSubcategoryID
            FMRedmpDetail.RequestedPurchaseAmount = redmpDetail.RequestedPurchaseAmount
            FMRedmpDetail.RequestedQuantity = redmpDetail.RequestedQuantity

            FMTxn.FarmersMarketEBTRedemptionTransactionDetails.Add(FMRedmpDetail)
        Next

    End Sub

End Class
