''' <summary>
''' Builds an Excel workbook from a template for one inventory audit. Generate first calls LoadData,
''' which stores the audit, its detail rows, the invoices gathered from those details, the
''' redemption rows and the vendor in private properties. It then fills the cover sheet (index 0)
''' cell by cell and writes tabular sheets 2 through 7; sheet 1 is not touched here. Each Add…Row
''' method selects its sheet, declares column types when DefineColumns asks for them, and appends
''' one row. After a sheet's last row, a Format…Rows call, SaveRows("A3") and AutoFitColumns run in
''' that order. UPC, subcategory and supplier lookups are cached by ID in SortedLists for the life
''' of the instance, so IDs repeated across sheets are fetched once.
''' </summary>
<CLSCompliant(False)>
Public Class InventoryAuditXLSXReport
    Inherits ExcelAutomation

    ''' <summary>
    ''' The template bytes go to the base class. The optional thread ID lets a caller report a
    ''' comment thread that has been picked but not yet saved on the audit.
    ''' </summary>
    Public Sub New(TemplateContent As Byte(), Optional CommentThreadID As Integer? = Nothing)
        MyBase.New(TemplateContent)
        ' Kept until LoadData runs, where a non-null value replaces the thread ID loaded with the
        ' audit.
        Me.InventoryAuditCommentThreadID = CommentThreadID
    End Sub

    ''' <summary>
    ''' Nothing means the report uses the comment thread stored on the audit record.
    ''' </summary>
    Private Property InventoryAuditCommentThreadID As Integer?

    Private Property InventoryAudit As InventoryAudit

    Private Property InventoryAuditDetails As List(Of InventoryAuditDetail)

    Private Property InventoryAuditInvoices As List(Of InventoryAuditInvoice)

    Private Property InventoryAuditRedemptionRows As List(Of InventoryAuditRedemptionRow)

    Private Property Vendor As Vendor

    ''' <summary>
    ''' Fills every data property that Generate and the lookup helpers read. It must run before
    ''' GetVendorWicID, GetLocationName, GetPeerGroupName and the other helpers that read Vendor or
    ''' InventoryAudit.
    ''' </summary>
    Private Sub LoadData(InventoryAuditID As Integer)

        Dim inventoryAuditData = InventoryAudit.GetInventoryAudit(InventoryAuditID)

        ' Set the threadid to the just selected thread since it is not saved into the table yet.
        inventoryAuditData.InventoryAudit.CommentThreadID = If(Me.InventoryAuditCommentThreadID, inventoryAuditData.InventoryAudit.CommentThreadID)
        ' If() with a nullable first operand keeps the saved thread when the constructor received
        ' Nothing. For example, passing 42 reports thread 42 even if the record still holds
        ' another thread or none.
        Me.InventoryAudit = inventoryAuditData.InventoryAudit

        Me.InventoryAuditDetails = Me.InventoryAudit.InventoryAuditDetails
        ' Flattens the invoices of all detail rows into one list, in detail order. Generate later
        ' matches each invoice back to its detail row through InventoryAuditDetailID.
        Me.InventoryAuditInvoices = Me.InventoryAudit.InventoryAuditDetails.SelectMany(Function(iad) iad.InventoryAuditInvoices).ToList()

        ' The loaded audit itself is passed as the filter that selects its redemption rows.
        Me.InventoryAuditRedemptionRows = InventoryAudit.GetInventoryAuditRedemptionRows(CType(Me.InventoryAudit, InventoryAuditRedemptionFilter))

        ' The vendor feeds the cover page name, WIC ID, location, local agency and peer group.
        Me.Vendor = Vendor.GetVendor(Me.InventoryAudit.VendorID)

    End Sub

    ''' <summary>
    ''' Returns an empty string when no staff ID is given or when the lookup finds no person, so the
    ''' cover cell is simply blank.
    ''' </summary>
    Private Function GetStaffMemberName(StaffID As Integer?) As String

        If StaffID.HasValue Then
            Dim staffPerson = ComplianceBuy.GetPersonByID(StaffID.Value).Person
            If staffPerson IsNot Nothing Then Return staffPerson.FullName
        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' Returns all comments of a thread as one string, newest first, so several comments fit in one
    ''' cell. Comments dated 9:00 and 10:00 become "10:00 entry" + vbCr + "9:00 entry". A missing
    ''' thread ID, a Nothing result from the data service, or an empty list all give an empty
    ''' string.
    ''' </summary>
    Private Function GetComments(CommentThreadID As Integer?) As String

        Dim comments As New List(Of Comment)

        If CommentThreadID.HasValue Then
            comments = DataServicesFactory.GetCommonDataservice.GetComments(CommentThreadID.Value)
        End If

        ' The Nothing check covers a data service that returns no list at all, not just an empty
        ' one.
        If comments IsNot Nothing AndAlso comments.Any Then

            comments = (From c In comments
                        Order By c.CommentDate Descending).ToList

            ' A single comment skips String.Join. It gives the same text the join would produce.
            If comments.Count = 1 Then
                Return GetComment(comments(0))
            Else
                Return String.Join(vbCr, comments.Select(Function(c) GetComment(c)))
            End If

        End If

        Return String.Empty

    End Function

    Private Function GetComment(comment As Comment) As String

        ' Month/day/year with a 12-hour clock and AM/PM. Under .NET custom formatting, the "/"
        ' separator and the AM/PM designator follow the current culture.
        Dim Date_ As String = comment.CommentDate.ToString("MM/dd/yyyy hh:mm:ss tt")
        ' Comment content is stored as a flow document; only its plain text reaches the sheet.
        Dim Text As String = comment.GetPlainTextFromFlowDocument(comment.Content)
        Return $"{Date_} - {Text}"

    End Function

    ''' <summary>
    ''' Prefers the vendor's WIC ID history and returns it with a "V" prefix, so a WIC ID of 1234
    ''' shows as "V1234". With no history record it falls back to the vendor's ApplicationId with no
    ''' prefix.
    ''' </summary>
    Private Function GetVendorWicID() As String

        ' New Date is Date.MinValue, so the range has no real lower bound. The upper bound is the
        ' second visit date, or the current time when Date2 is Nothing.
        Dim vendorWIC As VendorWICIdHistory = Vendor.GetVendorWIC(Me.Vendor.ID, New Date, If(Me.InventoryAudit.Date2, TormevoDateTime.Now))

        If vendorWIC Is Nothing Then Return Me.Vendor.ApplicationId

        Return "V" & vendorWIC.VendorWICId

    End Function

    ''' <summary>
    ''' Uses only the vendor's current physical address. A vendor with none gets a blank location.
    ''' </summary>
    Private Function GetLocationName() As String

        Dim currentVendorAddress = Me.Vendor.CurrentPhysicalAddress

        If currentVendorAddress IsNot Nothing Then Return currentVendorAddress.GetFullAddress()

        Return String.Empty

    End Function

    ''' <summary>
    ''' LocalAgency is read only when LocalAgencyID has a value. With no ID the cell is blank.
    ''' </summary>
    Private Function GetLocalAgencyName() As String

        If Me.Vendor.LocalAgencyID.HasValue Then Return Me.Vendor.LocalAgency.DisplayName

        Return String.Empty

    End Function

    ''' <summary>
    ''' The peer group is looked up as of the second visit date, or the current time if there was no
    ''' second visit. A missing assignment or a peer group ID that no longer resolves both give an
    ''' empty string.
    ''' </summary>
    Private Function GetPeerGroupName() As String

        Dim vendorPeerGroupAssignment = DataServicesFactory.GetVendorDataservice.GetVendorPeerGroupAssignment(Me.Vendor.ID, If(Me.InventoryAudit.Date2, TormevoDateTime.Now))

        If vendorPeerGroupAssignment IsNot Nothing Then
            Dim assignedPeerGroup = PeerGroup.GetPeerGroup(vendorPeerGroupAssignment.PeerGroupID)
            Return If(assignedPeerGroup Is Nothing, String.Empty, assignedPeerGroup.Name)
        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' Finds the name for the audit's data source ID in the configured list. An unset ID, or one
    ''' not in the list, gives an empty string instead of an error.
    ''' </summary>
    Private Function GetDataSourceName() As String

        If Me.InventoryAudit.lkInventoryAuditDataSourceID.HasValue Then
            Dim dataSource = (From ds In Configuration.Current.InventoryAuditDataSources
                              Where ds.ID = Me.InventoryAudit.lkInventoryAuditDataSourceID.Value).FirstOrDefault
            Return If(dataSource Is Nothing, String.Empty, dataSource.Name)
        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' Same lookup pattern as GetDataSourceName, applied to the configured price factor levels.
    ''' </summary>
    Private Function GetPriceFactorLevel() As String

        If Me.InventoryAudit.lkInventoryAuditPriceFactorLevelID.HasValue Then
            Dim priceFactorLevel = (From pf In Configuration.Current.InventoryAuditPriceFactorLevels
                                    Where pf.ID = Me.InventoryAudit.lkInventoryAuditPriceFactorLevelID.Value).FirstOrDefault
            Return If(priceFactorLevel Is Nothing, String.Empty, priceFactorLevel.Name)
        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' An audit with no assessment attached shows a blank assessment cell.
    ''' </summary>
    Private Function GetAssessmentName() As String

        Return If(Me.InventoryAudit.InventoryAuditAssessment Is Nothing, String.Empty, Me.InventoryAudit.InventoryAuditAssessment.Name)

    End Function

    ''' <summary>
    ''' Per-instance cache keyed by subcategory ID. Because the detail rows are walked once per
    ''' sheet, each ID would otherwise be fetched again for every sheet.
    ''' </summary>
    Private Property FoodSubCategories As New SortedList(Of Integer, FoodSubcategory)

    Private Function GetFoodSubCategory(FoodSubCategoryID As Integer) As FoodSubcategory

        ' The ContainsKey check keeps Add from throwing on a duplicate key. A Nothing result is
        ' cached as well, so an unknown ID is also fetched only once.
        If Not FoodSubCategories.ContainsKey(FoodSubCategoryID) Then
            FoodSubCategories.Add(FoodSubCategoryID, FoodSubcategory.GetFoodSubcategory(FoodSubCategoryID))
        End If

        Return FoodSubCategories(FoodSubCategoryID)

    End Function

    Private Function GetFoodSubCategoryName(FoodSubCategoryID As Integer) As String

        Dim subCategory = GetFoodSubCategory(FoodSubCategoryID)

        Return If(subCategory Is Nothing, String.Empty, subCategory.Description)

    End Function

    Private Property UPCs As New SortedList(Of Integer, UPC)

    ''' <summary>
    ''' Nothing, zero and negative IDs all fail the GetValueOrDefault &gt; 0 test. They skip the
    ''' lookup and return Nothing, which GetUpcCode and GetUpcDescription turn into empty strings.
    ''' </summary>
    Private Function GetUPC(UpcID As Integer?) As UPC

        If UpcID.GetValueOrDefault > 0 Then

            If Not UPCs.ContainsKey(UpcID.Value) Then
                UPCs.Add(UpcID.Value, UPC.GetUpc(UpcID.Value, Nothing))
            End If

            Return UPCs(UpcID.Value)

        End If

        Return Nothing

    End Function

    Private Function GetUpcCode(UpcID As Integer?) As String

        Dim upcItem = GetUPC(UpcID)

        Return If(upcItem Is Nothing, String.Empty, upcItem.Code)

    End Function

    Private Function GetUpcDescription(UpcID As Integer?) As String

        Dim upcItem = GetUPC(UpcID)

        Return If(upcItem Is Nothing, String.Empty, upcItem.Description)

    End Function

    ''' <summary>
    ''' Cache of formula suppliers by ID. It follows the same fetch-once rule as the UPC and
    ''' subcategory caches.
    ''' </summary>
    Private Property FormulaSuppliers As New SortedList(Of Integer, FormulaSupplier)

    Private Function GetFormulaSupplier(FormulaSupplierID As Integer) As FormulaSupplier

        If Not FormulaSuppliers.ContainsKey(FormulaSupplierID) Then
            FormulaSuppliers.Add(FormulaSupplierID, FormulaSupplier.GetFormulaSupplierByID(FormulaSupplierID))
        End If

        Return FormulaSuppliers(FormulaSupplierID)

    End Function

    ''' <summary>
    ''' Cache of grocery suppliers by ID, filled on first request and reused after that.
    ''' </summary>
    Private Property GrocerySuppliers As New SortedList(Of Integer, GrocerySupplier)

    Private Function GetGrocerySupplier(GrocerySupplierID As Integer) As GrocerySupplier

        If Not GrocerySuppliers.ContainsKey(GrocerySupplierID) Then
            GrocerySuppliers.Add(GrocerySupplierID, GrocerySupplier.GetGrocerySupplierByID(GrocerySupplierID))
        End If

        Return GrocerySuppliers(GrocerySupplierID)

    End Function

    ''' <summary>
    ''' Picks the distributor by precedence: formula supplier, then grocery supplier, then the
    ''' free-text wholesaler name. Zero or Nothing IDs count as absent. For example,
    ''' FormulaSupplierID 0 with GrocerySupplierID 7 returns grocery supplier 7's name. A Nothing
    ''' invoice gives an empty string.
    ''' </summary>
    Private Function GetDistributorName(InventoryAuditInvoice As InventoryAuditInvoice) As String

        If InventoryAuditInvoice IsNot Nothing Then

            If InventoryAuditInvoice.FormulaSupplierID.GetValueOrDefault > 0 Then
                Return GetFormulaSupplierName(InventoryAuditInvoice.FormulaSupplierID.Value)

            ElseIf InventoryAuditInvoice.GrocerySupplierID.GetValueOrDefault > 0 Then
                Return GetGrocerySupplierName(InventoryAuditInvoice.GrocerySupplierID.Value)

            Else
                Return InventoryAuditInvoice.WholeSalerName
            End If

        End If

        Return String.Empty

    End Function

    Private Function GetFormulaSupplierName(FormulaSupplierID As Integer) As String

        Dim supplier = GetFormulaSupplier(FormulaSupplierID)
        Return If(supplier Is Nothing, String.Empty, supplier.Name)

    End Function

    Private Function GetGrocerySupplierName(GrocerySupplierID As Integer) As String

        Dim supplier = GetGrocerySupplier(GrocerySupplierID)
        Return If(supplier Is Nothing, String.Empty, supplier.Name)

    End Function

    ''' <summary>
    ''' A missing type ID is compared as Integer.MinValue, so the query runs without reading the
    ''' nullable's Value. When nothing matches, the name is empty.
    ''' </summary>
    Private Function GetEBTRedemptionTransactionTypeName(ctEBTRedemptionTransactionTypeId As Integer?) As String

        Dim transactionType = (From tt In Configuration.Current.EBTRedemptionTransactionTypes
                               Where tt.ID = ctEBTRedemptionTransactionTypeId.GetValueOrDefault(Integer.MinValue)).FirstOrDefault
        Return If(transactionType Is Nothing, String.Empty, transactionType.Name)

    End Function

    ''' <summary>
    ''' Entry point. Sheets are written in a fixed order: cover 0, summary 2, first-visit counts 3,
    ''' second-visit counts 4, invoices 5, redemptions 6, high redemptions 7. Each tabular sheet is
    ''' written only when its source list has rows, so a sheet with no data keeps its template
    ''' content.
    ''' </summary>
    Public Sub Generate(InventoryAuditID As Integer)

        LoadData(InventoryAuditID)

        ' Date1 and Date2 are each passed twice. PopulateCoverPage writes one copy as a date and
        ' the other as a time in separate cells.
        PopulateCoverPage(sheetIndex:=0,
                          VendorName:=Me.Vendor.Name,
                          VendorID:=GetVendorWicID(),
                          Location:=GetLocationName(),
                          DataSource:=GetDataSourceName(),
                          AuditOpenDate:=Me.InventoryAudit.OpenedDate,
                          AuditCloseDate:=Me.InventoryAudit.CompletedDate,
                          FirstVisitDate:=Me.InventoryAudit.Date1,
                          FirstVisitTime:=Me.InventoryAudit.Date1,
                          FirstVisitStaffMember:=GetStaffMemberName(Me.InventoryAudit.VisitingStaff1ID),
                          AuditComments:=GetComments(Me.InventoryAudit.CommentThreadID),
                          ReportDate:=TormevoDateTime.Now,
                          PeerGroup:=GetPeerGroupName(),
                          LocalAgency:=GetLocalAgencyName(),
                          PriceFactor:=GetPriceFactorLevel(),
                          AuditAssessment:=GetAssessmentName(),
                          DateOfSecondVisit:=Me.InventoryAudit.Date2,
                          TimeOfSecondVisit:=Me.InventoryAudit.Date2,
                          SecondVisitStaffMember:=GetStaffMemberName(Me.InventoryAudit.VisitingStaff2ID))

        ' The summary and the two visit-count sheets all come from the detail rows, one row per
        ' detail on each sheet.
        If Me.InventoryAuditDetails IsNot Nothing AndAlso Me.InventoryAuditDetails.Count > 0 Then

            For Each iad In Me.InventoryAuditDetails

                AddAuditSummaryRow(sheetIndex:=2,
                                  FoodSubcategory:=GetFoodSubCategoryName(iad.FoodSubCategoryID),
                                  UPC:=GetUpcCode(iad.UPCID),
                                  ProductDescription:=GetUpcDescription(iad.UPCID),
                                  PriceFactor:=iad.PriceFactor.GetValueOrDefault,
                                  FirstShelf:=iad.ShelfQuantity1,
                                  FirstStorage:=iad.StorageQuantity1,
                                  FirstTotal:=iad.TotalQuantity1,
                                  CalculatedFirstValue:=iad.TotalPrice1,
                                  SecondShelf:=iad.ShelfQuantity2.GetValueOrDefault,
                                  SecondStorage:=iad.StorageQuantity2.GetValueOrDefault,
                                  SecondTotal:=iad.TotalQuantity2,
                                  CalculatedSecondValue:=iad.TotalPrice2,
                                  InvoicedTotal:=iad.InvoicedTotal.GetValueOrDefault,
                                  CalculatedInvoicedValue:=iad.InvoicedPrice,
                                  RedeemedTotal:=iad.RedeemedTotal.GetValueOrDefault,
                                  CalculatedRedeemedValue:=iad.RedeemedPrice,
                                  NET:=iad.NetAmount,
                                  CalculatedNETValue:=iad.NetPrice)

            Next

            ' The batch for sheet 2 is formatted, saved from A3, and then columns A through R are
            ' fitted. The 18 letters match the 18 values in each summary row. This trio must run
            ' before the next sheet's rows begin.
            FormatAuditSummaryRows()
            SaveRows("A3")
            AutoFitColumns("A:R")

            For Each iad In Me.InventoryAuditDetails

                ' The first-visit sheet uses the first-visit price and quantities directly.
                AddVisitCountRow(sheetIndex:=3,
                                 FoodSubcategory:=GetFoodSubCategoryName(iad.FoodSubCategoryID),
                                 UPC:=GetUpcCode(iad.UPCID),
                                 ProductDescription:=GetUpcDescription(iad.UPCID),
                                 ShelfPrice:=iad.Price1,
                                 ShelfQty:=iad.ShelfQuantity1,
                                 StorageQty:=iad.StorageQuantity1,
                                 TotalQty:=iad.TotalQuantity1)

            Next

            FormatVisitCountRows()
            SaveRows("A3")
            AutoFitColumns("A:G")

            For Each iad In Me.InventoryAuditDetails

                ' Second-visit values go through GetValueOrDefault, so a detail without a second
                ' count shows 0 rather than a blank cell. The visit-count layout is shared with
                ' sheet 3.
                AddVisitCountRow(sheetIndex:=4,
                                 FoodSubcategory:=GetFoodSubCategoryName(iad.FoodSubCategoryID),
                                 UPC:=GetUpcCode(iad.UPCID),
                                 ProductDescription:=GetUpcDescription(iad.UPCID),
                                 ShelfPrice:=iad.Price2.GetValueOrDefault,
                                 ShelfQty:=iad.ShelfQuantity2.GetValueOrDefault,
                                 StorageQty:=iad.StorageQuantity2.GetValueOrDefault,
                                 TotalQty:=iad.TotalQuantity2)

            Next

            FormatVisitCountRows()
            SaveRows("A3")
            AutoFitColumns("A:G")

        End If

        ' The invoice sheet needs both lists. Its rows take subcategory, UPC and price factor from
        ' each invoice's detail row.
        If Me.InventoryAuditDetails IsNot Nothing AndAlso Me.InventoryAuditDetails.Count > 0 AndAlso Me.InventoryAuditInvoices IsNot Nothing AndAlso Me.InventoryAuditInvoices.Count > 0 Then

            For Each iai In Me.InventoryAuditInvoices

                ' Linear search of the detail rows for each invoice, using the invoice's detail
                ' ID.
                Dim iad = Me.InventoryAuditDetails.FirstOrDefault(Function(det) det.ID = iai.InventoryAuditDetailID)

                AddInvoiceCountRow(sheetIndex:=5,
                                   FoodSubcategory:=GetFoodSubCategoryName(iad.FoodSubCategoryID),
                                   UPC:=GetUpcCode(iad.UPCID),
                                   ProductDescription:=GetUpcDescription(iad.UPCID),
                                   WholesalerDistributorName:=GetDistributorName(iai),
                                   InvoiceDate:=iai.DateReceived,
                                   QtyReceived:=iai.QuantityReceived,
                                   PriceFactor:=iad.PriceFactor,
                                   CalculatedInvoiceValue:=iad.PriceFactor.GetValueOrDefault * iai.QuantityReceived,
                                   Comments:=GetComments(iai.CommentThreadID))

            Next

            FormatInvoiceCountRows()
            SaveRows("A3")
            AutoFitColumns("A:I")

        End If

        ' Redemption rows are loaded separately from the details, so this sheet can be filled even
        ' when the audit has no detail rows.
        If Me.InventoryAuditRedemptionRows IsNot Nothing AndAlso Me.InventoryAuditRedemptionRows.Count > 0 Then

            For Each iard In Me.InventoryAuditRedemptionRows

                ' Subcategory, UPC code and description come straight from the redemption row's
                ' own objects, not through the cached lookups used on the other sheets.
                AddRedemptionCountRow(sheetIndex:=6,
                                      TransactionDateTime:=iard.EBTRedemptionTransaction.VendorTransactionDateTime,
                                      TransactionNumber:=iard.EBTRedemptionTransaction.EBTUniqueTransactionID,
                                      AuditedFoodSubcategory:=iard.SummaryFoodSubCategory.Description,
                                      TransactionType:=GetEBTRedemptionTransactionTypeName(iard.EBTRedemptionTransaction.ctEBTRedemptionTransactionTypeID),
                                      UPC:=iard.UPC.Code,
                                      UPCDescription:=iard.UPC.Description,
                                      PaidQuantity:=iard.EBTRedemptionTransactionDetail.PaidQuantity,
                                      PurchasePrice:=iard.EBTRedemptionTransactionDetail.RequestedPurchaseAmount,
                                      AmountPaid:=iard.EBTRedemptionTransactionDetail.PaidAmount)

            Next

            FormatRedemptionCountRows()
            SaveRows("A3")
            AutoFitColumns("A:I")

        End If

        ' Sheet 7 repeats the summary layout. Only the last two columns change, to the
        ' over-redeemed quantity and the amount owed.
        If InventoryAuditDetails IsNot Nothing AndAlso InventoryAuditDetails.Count > 0 Then

            For Each iad In InventoryAuditDetails

                AddHighRedemptionCountRow(sheetIndex:=7,
                                        FoodSubcategory:=GetFoodSubCategoryName(iad.FoodSubCategoryID),
                                        UPC:=GetUpcCode(iad.UPCID),
                                        ProductDescription:=GetUpcDescription(iad.UPCID),
                                        PriceFactor:=iad.PriceFactor.GetValueOrDefault,
                                        FirstShelf:=iad.ShelfQuantity1,
                                        FirstStorage:=iad.StorageQuantity1,
                                        FirstTotal:=iad.TotalQuantity1,
                                        CalculatedFirstValue:=iad.TotalPrice1,
                                        SecondShelf:=iad.ShelfQuantity2.GetValueOrDefault,
                                        SecondStorage:=iad.StorageQuantity2.GetValueOrDefault,
                                        SecondTotal:=iad.TotalQuantity2,
                                        CalculatedSecondValue:=iad.TotalPrice2,
                                        InvoicedTotal:=iad.InvoicedTotal.GetValueOrDefault,
                                        CalculatedInvoicedValue:=iad.InvoicedPrice,
                                        RedeemedTotal:=iad.RedeemedTotal.GetValueOrDefault,
                                        CalculatedRedeemedValue:=iad.RedeemedPrice,
                                        OverRedeemed:=iad.OverRedeemedAmount,
                                        AmountOwed:=iad.OverRedeemedPrice)

            Next

            FormatHighRedemptionCountRows()
            SaveRows("A3")
            AutoFitColumns("A:R")

        End If

    End Sub

    ''' <summary>
    ''' Column C holds the left-hand fields and column F the right-hand ones. Date and time values
    ''' are written as preformatted strings with the "@" text format, so Excel keeps the exact text.
    ''' A Nothing date leaves the template cell unchanged, unlike the string fields, which are
    ''' always written.
    ''' </summary>
    Private Sub PopulateCoverPage(sheetIndex As Integer,
                                  VendorName As String,
                                  VendorID As String,
                                  Location As String,
                                  DataSource As String,
                                  AuditOpenDate As Date?,
                                  AuditCloseDate As Date?,
                                  FirstVisitDate As Date?,
                                  FirstVisitTime As Date?,
                                  FirstVisitStaffMember As String,
                                  AuditComments As String,
                                  ReportDate As Date?,
                                  PeerGroup As String,
                                  LocalAgency As String,
                                  PriceFactor As String,
                                  AuditAssessment As String,
                                  DateOfSecondVisit As Date?,
                                  TimeOfSecondVisit As Date?,
                                  SecondVisitStaffMember As String)

        SelectSheet(sheetIndex)

        SetCellValue("C3", VendorName, Nothing)
        SetCellValue("C4", VendorID, Nothing)
        SetCellValue("C5", Location, Nothing)
        SetCellValue("C7", DataSource, Nothing)
        If AuditOpenDate.HasValue Then SetCellValue("C9", AuditOpenDate.Value.ToString("MM/dd/yyyy"), "@")
        If AuditCloseDate.HasValue Then SetCellValue("C10", AuditCloseDate.Value.ToString("MM/dd/yyyy"), "@")
        If FirstVisitDate.HasValue Then SetCellValue("C12", FirstVisitDate.Value.ToString("MM/dd/yyyy"), "@")
        ' Same value as C12, reduced to hours and minutes on a 12-hour clock with AM/PM.
        If FirstVisitTime.HasValue Then SetCellValue("C13", FirstVisitTime.Value.ToString("hh:mm tt"), "@")
        SetCellValue("C14", FirstVisitStaffMember, Nothing)
        SetCellValue("C16", AuditComments, Nothing)

        ' ReportDate is passed as a Date? value rather than a formatted string, with no format
        ' argument.
        SetCellValue("F3", ReportDate, Nothing)
        SetCellValue("F4", PeerGroup, Nothing)
        SetCellValue("F5", LocalAgency, Nothing)
        SetCellValue("F7", PriceFactor, Nothing)
        SetCellValue("F9", AuditAssessment, Nothing)
        If DateOfSecondVisit.HasValue Then SetCellValue("F12", DateOfSecondVisit.Value.ToString("MM/dd/yyyy"), "@")
        If TimeOfSecondVisit.HasValue Then SetCellValue("F13", TimeOfSecondVisit.Value.ToString("hh:mm tt"), "@")
        SetCellValue("F14", SecondVisitStaffMember, Nothing)

    End Sub

    ''' <summary>
    ''' Called once per detail row, and reselects the sheet on every call. Column types are declared
    ''' only when DefineColumns returns True. Their order must match the positional values given to
    ''' AddRowValues: 3 strings followed by 15 numbers.
    ''' </summary>
    Private Sub AddAuditSummaryRow(sheetIndex As Integer,
                                   FoodSubcategory As String,
                                   UPC As String,
                                   ProductDescription As String,
                                   PriceFactor As Double?,
                                   FirstShelf As Double?,
                                   FirstStorage As Double?,
                                   FirstTotal As Double?,
                                   CalculatedFirstValue As Double?,
                                   SecondShelf As Double?,
                                   SecondStorage As Double?,
                                   SecondTotal As Double?,
                                   CalculatedSecondValue As Double?,
                                   InvoicedTotal As Double?,
                                   CalculatedInvoicedValue As Double?,
                                   RedeemedTotal As Double?,
                                   CalculatedRedeemedValue As Double?,
                                   NET As Double?,
                                   CalculatedNETValue As Double?)

        SelectSheet(sheetIndex)

        If DefineColumns() Then
            AddColumns(GetType(String), GetType(String), GetType(String), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?))
        End If

        AddRowValues(FoodSubcategory, UPC, ProductDescription, PriceFactor, FirstShelf, FirstStorage, FirstTotal, CalculatedFirstValue, SecondShelf, SecondStorage, SecondTotal, CalculatedSecondValue, InvoicedTotal, CalculatedInvoicedValue, RedeemedTotal, CalculatedRedeemedValue, NET, CalculatedNETValue)

    End Sub

    ''' <summary>
    ''' Currency columns D, H, L, N, P and R hold the price factor and the calculated first, second,
    ''' invoiced, redeemed and net values. Integer columns E–G, I–K, M, O and Q hold the matching
    ''' quantities.
    ''' </summary>
    Private Sub FormatAuditSummaryRows()

        FormatCellsByColumnAsCurrency("D", "H", "L", "N", "P", "R")
        FormatCellsByColumnAsInteger("E", "F", "G", "I", "J", "K", "M", "O", "Q")

    End Sub

    ''' <summary>
    ''' Shared by both visit sheets. The caller's sheetIndex decides whether a row lands on the
    ''' first-visit or the second-visit sheet. Each row has seven columns, A through G.
    ''' </summary>
    Private Sub AddVisitCountRow(sheetIndex As Integer,
                                 FoodSubcategory As String,
                                 UPC As String,
                                 ProductDescription As String,
                                 ShelfPrice As Double?,
                                 ShelfQty As Double?,
                                 StorageQty As Double?,
                                 TotalQty As Double?)

        SelectSheet(sheetIndex)

        If DefineColumns() Then
            AddColumns(GetType(String), GetType(String), GetType(String), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?))
        End If

        AddRowValues(FoodSubcategory, UPC, ProductDescription, ShelfPrice, ShelfQty, StorageQty, TotalQty)

    End Sub

    ''' <summary>
    ''' D is the shelf price. E through G are the shelf, storage and total quantities.
    ''' </summary>
    Private Sub FormatVisitCountRows()

        FormatCellsByColumnAsCurrency("D")
        FormatCellsByColumnAsInteger("E", "F", "G")

    End Sub

    ''' <summary>
    ''' Nine columns, A through I. Column E is declared as Date? so the invoice date stays a real
    ''' date that FormatInvoiceCountRows can format. Comments go last, in column I.
    ''' </summary>
    Private Sub AddInvoiceCountRow(sheetIndex As Integer,
                                   FoodSubcategory As String,
                                   UPC As String,
                                   ProductDescription As String,
                                   WholesalerDistributorName As String,
                                   InvoiceDate As Date?,
                                   QtyReceived As Double?,
                                   PriceFactor As Double?,
                                   CalculatedInvoiceValue As Double?,
                                   Comments As String)

        SelectSheet(sheetIndex)

        If DefineColumns() Then
            AddColumns(GetType(String), GetType(String), GetType(String), GetType(String), GetType(Date?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(String))
        End If

        AddRowValues(FoodSubcategory, UPC, ProductDescription, WholesalerDistributorName, InvoiceDate, QtyReceived, PriceFactor, CalculatedInvoiceValue, Comments)

    End Sub

    ''' <summary>
    ''' E is the invoice date, F the quantity received, and G and H the price factor and the
    ''' calculated value. Column I, the comments, keeps its default format.
    ''' </summary>
    Private Sub FormatInvoiceCountRows()

        FormatCellsByColumnAsDate("E")
        FormatCellsByColumnAsInteger("F")
        FormatCellsByColumnAsCurrency("G", "H")

    End Sub

    ''' <summary>
    ''' The transaction date-time comes first, in column A. The paid quantity and the two money
    ''' amounts fill columns G through I.
    ''' </summary>
    Private Sub AddRedemptionCountRow(sheetIndex As Integer,
                                      TransactionDateTime As Date?,
                                      TransactionNumber As String,
                                      AuditedFoodSubcategory As String,
                                      TransactionType As String,
                                      UPC As String,
                                      UPCDescription As String,
                                      PaidQuantity As Double?,
                                      PurchasePrice As Double?,
                                      AmountPaid As Double?)

        SelectSheet(sheetIndex)

        If DefineColumns() Then
            AddColumns(GetType(Date?), GetType(String), GetType(String), GetType(String), GetType(String), GetType(String), GetType(Double?), GetType(Double?), GetType(Double?))
        End If

        AddRowValues(TransactionDateTime, TransactionNumber, AuditedFoodSubcategory, TransactionType, UPC, UPCDescription, PaidQuantity, PurchasePrice, AmountPaid)

    End Sub

    Private Sub FormatRedemptionCountRows()

        FormatCellsByColumnAsDateTime("A")
        FormatCellsByColumnAsInteger("G")
        FormatCellsByColumnAsCurrency("H", "I")

    End Sub

    ''' <summary>
    ''' Same 18-column layout and types as AddAuditSummaryRow. Columns Q and R hold the
    ''' over-redeemed quantity and the amount owed instead of the net figures.
    ''' </summary>
    Private Sub AddHighRedemptionCountRow(ByVal sheetIndex As Integer,
                                   FoodSubcategory As String,
                                   UPC As String,
                                   ProductDescription As String,
                                   PriceFactor As Double?,
                                   FirstShelf As Double?,
                                   FirstStorage As Double?,
                                   FirstTotal As Double?,
                                   CalculatedFirstValue As Double?,
                                   SecondShelf As Double?,
                                   SecondStorage As Double?,
                                   SecondTotal As Double?,
                                   CalculatedSecondValue As Double?,
                                   InvoicedTotal As Double?,
                                   CalculatedInvoicedValue As Double?,
                                   RedeemedTotal As Double?,
                                   CalculatedRedeemedValue As Double?,
                                   OverRedeemed As Double?,
                                   AmountOwed As Double?)

        SelectSheet(sheetIndex)

        If DefineColumns() Then
            AddColumns(GetType(String), GetType(String), GetType(String), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?), GetType(Double?))
        End If

        AddRowValues(FoodSubcategory, UPC, ProductDescription, PriceFactor, FirstShelf, FirstStorage, FirstTotal, CalculatedFirstValue, SecondShelf, SecondStorage, SecondTotal, CalculatedSecondValue, InvoicedTotal, CalculatedInvoicedValue, RedeemedTotal, CalculatedRedeemedValue, OverRedeemed, AmountOwed)

    End Sub

    ''' <summary>
    ''' Matches the summary formatting. Q, the over-redeemed quantity, is an integer column and R,
    ''' the amount owed, is a currency column.
    ''' </summary>
    Private Sub FormatHighRedemptionCountRows()

        FormatCellsByColumnAsCurrency("D", "H", "L", "N", "P", "R")
        FormatCellsByColumnAsInteger("E", "F", "G", "I", "J", "K", "M", "O", "Q")

    End Sub

End Class
