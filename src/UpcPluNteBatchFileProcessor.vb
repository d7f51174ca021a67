''' <summary>
''' Builds the rows of the UPC/PLU not-to-exceed batch file. It loads authorized UPCs, all peer
''' groups and the latest NTE prices, then keeps the UPCs whose authorization is open-ended or ended
''' no more than two days ago. Each UPC that also passes the per-item checks adds one
''' UpcPluNteBatchFile row and, linked to it, one price row per peer group (or per matched price).
''' After the loop it writes the header with the item count and marks the NTE cycle as processed.
''' Any failure is recorded in IsSuccessful, BatchProcessError and InnerException instead of being
''' thrown.
''' </summary>
Public Class UpcPluNteBatchFileProcessor
    Inherits EbtBatchFileProcessor

    ''' <summary>
    ''' Handed to the base processor through the MessageType override below.
    ''' </summary>
    Private Const m_MessageType As String = "9400"
    Protected Overrides ReadOnly Property MessageType As String
        Get
            Return m_MessageType
        End Get
    End Property

    ''' <summary>
    ''' Initializes a new instance of the <see cref="UpcPluNteBatchFileProcessor"/> class.
    ''' </summary>
    Public Sub New()
        ' BatchGroup set here is read again in GenerateData to look up how many files this group
        ' has already produced.
        FileName = GetFileNameFormat(BatchProcessType.UPCNTE)
        BatchProcessID = Lookup.BatchProcessEnum.GenerateEBTUPCPLUNTEBatchFile
        BatchGroup = BatchProcessType.UPCNTE
    End Sub

    ''' <summary>
    ''' Generates the data.
    ''' </summary>
    Protected Overrides Sub GenerateData()
        ' Counts only UPCs that get a file row; skipped items are excluded, and the total feeds
        ' both the header and RecordCount.
        Dim generatedCount As Integer = 0

        Dim upcs As List(Of UPC) = UPC.GetAllUpcsWithAuthorization()

        Dim activePeerGroups = PeerGroup.GetAllPeerGroups()
        Dim currPgNTEPrices = NTEPrices.GetLatestNTEPrices()

        ' Keeps a UPC only if it has an authorization that has no end date or ends on or after two
        ' days ago; if today is day 10, an end date of day 8 is kept and day 7 is dropped.
        upcs = upcs.Where(Function(_UPC) _UPC.UpcAuthorization IsNot Nothing AndAlso (Not _UPC.UpcAuthorization.EndDate.HasValue _
                          Or (_UPC.UpcAuthorization.EndDate.HasValue AndAlso _UPC.UpcAuthorization.EndDate.Value >= TormevoDate.Today.AddDays(-2)))).ToList

        ''include all that are active and have expired within the past two days
        If upcs IsNot Nothing AndAlso upcs.Any Then
            ' The new file's sequence number is one more than the count stored for this batch
            ' group and system ID.
            Dim fileCount = BatchProcessFileCount.GetBatchProcessFileCount(BatchGroup, SystemConfiguration.Current.WICEBTSystemID)
            Dim batchFileCount = fileCount + 1

            Try


                For Each upcItem In upcs
                    Dim upcStr As String = Nothing
                    ' The category code is trimmed and cut to its first two characters, so " 123 "
                    ' becomes "12"; a null code becomes an empty string.
                    If upcItem.FoodSubcategory.FoodCategory.CategoryCode IsNot Nothing AndAlso _
                    upcItem.FoodSubcategory.FoodCategory.CategoryCode.Trim().Length > 2 Then
                        upcStr = upcItem.FoodSubcategory.FoodCategory.CategoryCode.Trim().Substring(0, 2)
                    Else
                        upcStr = If(upcItem.FoodSubcategory.FoodCategory.CategoryCode, String.Empty).Trim()
                    End If
                    ' 99 should be added to the upcPlu file for completeness, but should not be transmitted to EBT
                    If (upcStr = "99" AndAlso SystemConfiguration.Current.SuppressEBTTransmissionOfFoodCategoryCode99()) Then
                        'continue - donot add 99 food category upcs to the variable length batch upc file
                    Else
                        Dim codeStr As String = upcItem.Code
                        If (codeStr.Length < upcItem.CodeLength) Then codeStr = codeStr.PadLeft(upcItem.CodeLength, "0"c)
                        ' The code is padded before this check, so "12345" with CodeLength 7
                        ' becomes "0012345" and is skipped when the setting is on; skipped items
                        ' are not counted.
                        If (codeStr.Length = 7 AndAlso SystemConfiguration.Current.SuppressEBTTransmissionOfInternalUpcCodes()) Then Continue For ' Internal Tormevo UPCs should not be transmitted to EBT
                        Dim partialUnitsOfMeasurePerWholeUnit As Decimal? = Nothing ' Partial Unit of Measure = Fluid Ounces for Formulas; Unused for other products
                        Dim upcFoodSubcategoryTimeframe = upcItem.FoodSubcategory.GetTimeframe()
                        ' Only formulas get a value here; a missing timeframe or missing
                        ' reconstituted ounces gives zero, which the next check skips, while
                        ' non-formulas stay Nothing and pass.
                        If (upcItem.FoodSubcategory.IsFormula()) Then
                            If (upcFoodSubcategoryTimeframe Is Nothing) Then
                                partialUnitsOfMeasurePerWholeUnit = 0
                            Else
                                partialUnitsOfMeasurePerWholeUnit = upcFoodSubcategoryTimeframe.ReconstitutedFluidOunces.GetValueOrDefault()
                            End If
                        End If
                        If (partialUnitsOfMeasurePerWholeUnit.HasValue AndAlso partialUnitsOfMeasurePerWholeUnit <= 0) Then
                            ' Unable to calculate exchangeSize / reconstituted fluid ounces for 1 Whole Unit of Measure; Exclude UPC from file transmission - Skip Item on CR License
                            Continue For
                        End If
                        Dim timeframeLower As Date = TormevoDate.AddDays(-1)
                        ' These defaults apply only when the UPC has no authorization; otherwise
                        ' the authorization's start date and any end date replace them.
                        Dim timeframeUpper As Date = New Date(2099, 12, 31) ' open-ended timeframes based on existence of active UpcAuthorization to avoid invalid EffectiveEndDate value of 99991231
                        If (upcItem.UpcAuthorization IsNot Nothing) Then
                            timeframeLower = upcItem.UpcAuthorization.StartDate
                            If (upcItem.UpcAuthorization.EndDate.HasValue) Then
                                timeframeUpper = upcItem.UpcAuthorization.EndDate.Value
                            End If
                        End If
                        ' A missing subcategory end date is read as the same 2099-12-31 default,
                        ' so it can only shorten the window, never extend it.
                        If (upcFoodSubcategoryTimeframe IsNot Nothing AndAlso upcFoodSubcategoryTimeframe.EndDate.GetValueOrDefault(New Date(2099, 12, 31)).Date < timeframeUpper.Date) Then
                            ' Use FoodSubcategory Timeframe End Date as effective end date whenever earlier than the UPC Authorization End Date (or when open ended)
                            timeframeUpper = upcFoodSubcategoryTimeframe.EndDate.GetValueOrDefault(New Date(2099, 12, 31))
                        End If
                        ' Keeps the start at least one day before the end: with a start of day 12
                        ' and an end of day 10, the start becomes day 9.
                        If (Not timeframeLower.Date.AddDays(1) < timeframeUpper.Date) Then
                            timeframeLower = timeframeUpper.Date.AddDays(-1)
                        End If
                        ' Checked again because the subcategory end date may have moved the end
                        ' earlier than the authorization date used by the first filter.
                        If (timeframeUpper < TormevoDate.Today.AddDays(-2)) Then
                            ' End Date expired over two days ago; Exclude UPC from file transmission - Skip Item on Tormevo Retail License
                            Continue For
                        End If
                        Dim batchItem = BatchData.UpcPluNteBatchFile.NewUpcPluNteBatchFileRow()
                        batchItem.UpcPluCode = codeStr
                        ' Each run of disallowed characters becomes one space, so "Milk, whole"
                        ' becomes "Milk whole"; the result is then cut to 50 characters.
                        Dim descriptionStr As String = System.Text.RegularExpressions.Regex.Replace(upcItem.Description, "[^A-Za-z-%0-9./$]+", " ") ' Converts special characters (including formatting codes and non-English foreign characters) into spaces
                        If (descriptionStr.Length > 50) Then descriptionStr = descriptionStr.Substring(0, 50)
                        batchItem.UpcPluDescription = descriptionStr
                        batchItem.CategoryCode = upcStr
                        ' The subcategory code is trimmed and cut to three characters the same way
                        ' as the category code.
                        If (upcItem.FoodSubcategory.SubcategoryCode IsNot Nothing AndAlso _
                    upcItem.FoodSubcategory.SubcategoryCode.Trim().Length > 3) Then
                            batchItem.SubcategoryCode = upcItem.FoodSubcategory.SubcategoryCode.Trim().Substring(0, 3)
                        Else
                            batchItem.SubcategoryCode = If(upcItem.FoodSubcategory.SubcategoryCode, String.Empty).Trim()
                        End If
                        ' Convert.ToSByte turns each Boolean into 1 or 0.
                        batchItem.IsPLUFlag = Convert.ToSByte(upcItem.IsPLU)
                        batchItem.BroadbandFlag = Convert.ToSByte(upcItem.CanApplyToWildcard)
                        batchItem.RebateFlag = Convert.ToSByte(upcItem.IsRebateItem)
                        ' A missing benefit quantity or package size defaults to 1; ExchangeSize
                        ' is later used to derive the per-unit NTE price.
                        batchItem.ExchangeSize = If(upcItem.BenefitQuantity Is Nothing, 1D, upcItem.BenefitQuantity.Value)
                        batchItem.PackageSize = If(upcItem.PackageSize Is Nothing, 1D, upcItem.PackageSize.Value)
                        batchItem.ManualAuthorizationFlag = 0 ' Not Used
                        ' Both dates are written as yyyy-MM-dd text.
                        batchItem.EffectiveStartDate = timeframeLower.ToString("yyyy-MM-dd")
                        batchItem.DeactivationDate = timeframeUpper.ToString("yyyy-MM-dd")

                        ' The row is added before the price rows so that they can reference it as
                        ' their parent row.
                        BatchData.UpcPluNteBatchFile.AddUpcPluNteBatchFileRow(batchItem)
                        ' Fruit and vegetable cash-value items get an NTE of 1 for every peer
                        ' group, with no lookup in the loaded prices.
                        If (upcItem.FoodSubcategory.IsFruitAndVegetablesCashValue()) Then
                            ' Price Per Transaction
                            For Each pg As PeerGroup In activePeerGroups
                                Dim upcPriceItem As MIStoEBTBatchFile.PeerGroupNTEPriceObjectRow = BatchData.PeerGroupNTEPriceObject.NewPeerGroupNTEPriceObjectRow()
                                upcPriceItem.PeerGroupID = pg.ID
                                upcPriceItem.UpcPluNteBatchFileRow = batchItem
                                upcPriceItem.NTEPrice = 1D
                                BatchData.PeerGroupNTEPriceObject.AddPeerGroupNTEPriceObjectRow(upcPriceItem)
                            Next
                        Else
                            For Each pg As PeerGroup In activePeerGroups

                                ' Takes the first price that matches the peer group, the
                                ' subcategory and the UPC's pricing tier; a UPC without a tier
                                ' matches nothing, so it gets no price rows but is still counted.
                                Dim ntePriceForPeerGroup = currPgNTEPrices.Where(Function(x) x.PeerGroupID = pg.ID AndAlso x.FoodSubcategoryID = upcItem.FoodSubcategoryID AndAlso upcItem.FoodSubcategoryPricingTierID.HasValue AndAlso x.PricingTierID = upcItem.FoodSubcategoryPricingTierID.Value).FirstOrDefault
                                If ntePriceForPeerGroup IsNot Nothing Then
                                    Dim upcPriceItem As MIStoEBTBatchFile.PeerGroupNTEPriceObjectRow = BatchData.PeerGroupNTEPriceObject.NewPeerGroupNTEPriceObjectRow()
                                    upcPriceItem.PeerGroupID = pg.ID
                                    upcPriceItem.UpcPluNteBatchFileRow = batchItem
                                    ' The per-unit NTE is derived from the matched price and this
                                    ' row's exchange size.
                                    upcPriceItem.NTEPrice = ntePriceForPeerGroup.DetermineUPCsPerUnitNTE(batchItem.ExchangeSize)
                                    BatchData.PeerGroupNTEPriceObject.AddPeerGroupNTEPriceObjectRow(upcPriceItem)
                                End If
                            Next
                        End If

                        generatedCount += 1
                    End If
                Next

                'generate header
                GenerateHeader(SystemConfiguration.Current.WICEBTSystemID, "9500", SystemConfiguration.Current.MessageVersion, SystemConfiguration.Current.EBTStateAgencyID, SystemConfiguration.Current.WICMISSystemID, TormevoDateTime.Now, batchFileCount, generatedCount)
                ' Runs only after the whole loop and the header succeed, and marks only the cycle
                ' of the first loaded price.
                If currPgNTEPrices IsNot Nothing AndAlso currPgNTEPrices.Any Then
                    NTECycle.MarkNTECycleAsProcessed(currPgNTEPrices.First.NTECycleID)
                End If
                RecordCount = generatedCount
                IsSuccessful = True
            Catch ex As Exception
                IsSuccessful = False
                InnerException = ex.ToString
                BatchProcessError = BatchProcessErrorCode.GenerationError
            End Try
        Else
            ' Reached when no UPC survives the filter; no file count is read and no header is
            ' written.
            IsSuccessful = False
            BatchProcessError = BatchProcessErrorCode.GenerationNoRecordsError
            InnerException = "There's no UPC records on Tormevo Database."
        End If

    End Sub
End Class
