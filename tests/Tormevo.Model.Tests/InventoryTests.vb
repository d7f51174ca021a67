Imports System.IO
Imports DataServices

''' <summary>
''' Inventory, cards, UPC and farmers' market jobs. Data kept through the
''' in-memory data service uses IDs and names of the 88xxxx / "LM " range.
''' </summary>
Public Class InventoryTests

    ''' <summary>
    ''' A Luhn check doubles every second digit from the right and sums the digits. For "59" that is
    ''' 5×2=10 → 1+0=1, plus 9, giving 10, which ends in zero, so it passes. "4111111111111112" sums
    ''' to 31, one more than its ...1 neighbour's 30, so it fails. A lone "7", an empty string and a
    ''' string with a letter are all expected to be rejected.
    ''' </summary>
    <Theory>
    <InlineData("59", True)>
    <InlineData("4111111111111112", False)>
    <InlineData("7", False)>
    <InlineData("", False)>
    <InlineData("12a4", False)>
    Public Sub LuhnCheckDigitAcceptsOnlyNumbersWhoseSumEndsInZero(number As String, valid As Boolean)
        ' The check is a shared function, so no card object or stored data is needed.
        Assert.Equal(valid, CardIssuance.IsValidLuhnCheckDigit(number))
    End Sub

    ''' <summary>
    ''' IDs outside the mapped values (holder type 0, status 3, reason 5) are expected to read as
    ''' Nothing rather than as a fallback label.
    ''' </summary>
    <Theory>
    <InlineData(1, 1, 3, "Primary Card Holder", "Active", "Replaced")>
    <InlineData(2, 2, 4, "Secondary Card Holder", "InActive", "Damaged")>
    <InlineData(0, 3, 5, Nothing, Nothing, Nothing)>
    Public Sub CardholderIDsReadAsText(holderType As Integer, status As Integer, reason As Integer, holderText As String, statusText As String, reasonText As String)
        Dim row As New CardholderSearchResult With {.CardHolderTypeID = holderType, .CardStatusTypeID = status, .CardStatusReasonID = reason}
        Assert.Equal(holderText, row.CardHolderType)
        Assert.Equal(statusText, row.CardStatusType)
        Assert.Equal(reasonText, row.CardStatusReason)
    End Sub

    ' Issue_Debit = 7, Maintenance_Credit = 10, Inventory_Debit = 15, Transfer_Debit = 17.
    <Theory>
    <InlineData(TransactionTypes.Inventory_Debit, 1, 0)>
    <InlineData(TransactionTypes.Available, 1, -1)>
    <InlineData(TransactionTypes.Issued, -1, 1)>
    <InlineData(TransactionTypes.Transfer_Debit, -1, 0)>
    <InlineData(TransactionTypes.Reserved, 0, 0)>
    Public Sub TransactionTypeMovesOnHandAndReservedCounts(type As TransactionTypes, onHand As Integer, reserved As Integer)
        ' The coefficients are the signs by which one transaction moves each count. Issued moves
        ' an item from on-hand into reserved (-1, +1), and Available moves it back (+1, -1).
        ' Reserved alone moves neither count.
        Assert.Equal(onHand, InventoryTransaction.GetOnHandTransactionCoefficient(type))
        Assert.Equal(reserved, InventoryTransaction.GetReservedTransactionCoefficient(type))
    End Sub

    <Fact>
    Public Sub ReservedItemBelongsToItsIssuanceFamilyUntilReleasedAsOftenAsIssued()
        ' The ID sits in the 88xxxx range so it cannot collide with rows other tests keep.
        Const itemID As Integer = 880013
        ' Two Issued and one Available leave a net of one reservation still open, so the item
        ' should still count as reserved after the loop.
        For Each type In {TransactionTypes.Issued, TransactionTypes.Issued, TransactionTypes.Available}
            InventoryTransaction.SaveOrUpdateInventoryTransaction(New InventoryTransaction With {.ItemID = itemID, .ctTransactionTypeID = type})
        Next
        ' The issuance row is what ties the reserved item to family 4242.
        InMemoryDataService.Keep(New ProductItemIssuance With {.ItemID = itemID, .FamilyID = 4242})

        Assert.Equal(4242, InventoryTransaction.GetCurrentlyReservedFamilyID(itemID))

        ' A second Available balances the two Issued entries. The item is then released, and the
        ' lookup returns 0, meaning no family.
        InventoryTransaction.SaveOrUpdateInventoryTransaction(New InventoryTransaction With {.ItemID = itemID, .ctTransactionTypeID = TransactionTypes.Available})
        Assert.Equal(0, InventoryTransaction.GetCurrentlyReservedFamilyID(itemID))
    End Sub

    <Fact>
    Public Sub LoweringReservationCountsReportsWhetherThereWereItems()
        ' The item list may repeat a product, here 880015 twice.
        Dim items = {New Item With {.ProductID = 880015}, New Item With {.ProductID = 880015}, New Item With {.ProductID = 880016}}
        Assert.True(Item.LowerWarehouseReservationCounts(880001, items))
        ' An empty list gives False, so the result reports whether any items were passed in.
        Assert.False(Item.LowerWarehouseReservationCounts(880001, New List(Of Item)))
    End Sub

    <Theory>
    <InlineData(0, "New or N/A")>
    <InlineData(1, "Request New")>
    Public Sub TransferRequestStatusReadsAsText(statusID As Integer, name As String)
        ' Status 0 doubles as "new" and "not applicable", so a request with no status set reads
        ' the same as a new one.
        Dim request As New InventoryTransferRequest With {.ctInventoryTransferRequestStatusID = statusID}
        Assert.Equal(name, request.InventoryTransferRequestStatusName)
    End Sub

    <Fact>
    Public Sub ItemRowClonesAndYieldsAnEmptyProductRow()
        Dim row As New ProductInventoryItemSearchResult With {.ItemID = 77, .ProductName = "LM Pump", .QuantityOnHand = 4, .WarehouseID = 880002}
        row.ItemSearchResults.Add(New ProductInventoryItemSearchResult With {.ItemID = 78})

        ' DeepClone is expected to return a distinct object that carries the same field values.
        Dim copy = row.DeepClone()
        Assert.NotSame(row, copy)
        Assert.Equal(77, copy.ItemID)
        Assert.Equal("LM Pump", copy.ProductName)

        Dim product = row.CreateProductInventorySearchResultFromMe()
        ' IsNotType checks the exact type, so the product row may be a base type of the item row
        ' but not the item row type itself.
        Assert.IsNotType(Of ProductInventoryItemSearchResult)(product)
        Assert.Equal("LM Pump", product.ProductName)
        Assert.Equal(4, product.QuantityOnHand)
        Assert.Equal(880002, product.WarehouseID)
        ' The source row holds one child result, yet the product row starts with an empty child
        ' list; children are not carried over.
        Assert.Empty(product.ItemSearchResults)
    End Sub

    <Theory>
    <InlineData("12345", "012345")>
    <InlineData("123456", "123456")>
    <InlineData("1234567", "000001234567")>
    Public Sub UpcCodesArePaddedToSixOrTwelveDigits(code As String, padded As String)
        ' Codes under six digits are left-padded to six, and six stays as is. Anything longer goes
        ' to twelve, so "1234567" gains five zeros.
        Assert.Equal(padded, UPC.PadUpcCode(code))
    End Sub

    <Fact>
    Public Sub UpcDisplayShowsTheLastCodeLengthCharacters()
        ' CodeLength 7 keeps the last seven characters of the twelve-digit code, "1234567", before
        ' the description.
        Assert.Equal("1234567 LM Milk", New UPC With {.Code = "000001234567", .CodeLength = 7, .Description = "LM Milk"}.UpcDisplay())
        ' A code shorter than CodeLength ("42" with 6) is shown whole, with no padding added and
        ' no error raised.
        Assert.Equal("42 LM Eggs", New UPC With {.Code = "42", .CodeLength = 6, .Description = "LM Eggs"}.UpcDisplay())
    End Sub

    <Fact>
    Public Sub D4FileHasOneFixedWidthRecordPerAuthorizedUpc()
        Dim category As New FoodCategory With {.CategoryCode = "19", .Description = "LM Fruit"}
        Dim subcategory As New FoodSubcategory With {.SubcategoryCode = "001", .Description = "LM Fresh Fruit", .FoodCategory = category}
        Dim upc As New UPC With {.Code = "4400011", .CodeLength = 7, .Description = "LM Apples", .ShortDescription = "LM APPLES",
            .PackageSize = 12.5D, .CanApplyToWildcard = True, .FoodSubcategoryPricingTierID = 7, .FoodSubcategory = subcategory,
            .UpcAuthorization = New UpcAuthorization With {.StartDate = #1/15/2024#}}
        ' The UPC is kept so the download finds it through the in-memory data service.
        InMemoryDataService.Keep(upc)
        Dim file = Path.GetTempFileName()
        Try
            ' The download writes to the temporary path and returns True on success.
            Assert.True(upc.DownloadUPCFile(file, True))

            ' In the record the code is left-padded with zeros to 17 digits, and that padded form
            ' identifies the line.
            Dim line = IO.File.ReadAllLines(file).Single(Function(l) l.Contains("00000000004400011"))
            ' Text fields are fixed-width. The long description is left-aligned in 50, the
            ' category and subcategory descriptions are right-aligned in 50, and the short
            ' description is left-aligned in 24. Package size 12.5 becomes "01250" with two
            ' implied decimals, the start date is written as yyyyMMdd, and an absent end date is
            ' written as eight zeros.
            Dim expected = String.Concat("1344", "00000000004400011", "LM Apples".PadRight(50), "19", "LM Fruit".PadLeft(50), "001",
                "LM Fresh Fruit".PadLeft(50), Space(10), "01250", "00000", Space(50), Space(6), "03", Space(15), "20240115", "00000000",
                "07", "1", "0", "LM APPLES".PadRight(24), "0", "007")
            Assert.StartsWith("D4", line)
            ' Only the "D4" prefix of the first eight characters is asserted; everything from the
            ' ninth character on must match exactly.
            Assert.Equal(expected, line.Substring(8))
        Finally
            ' The Finally block removes the temporary file even when an assertion fails.
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub FarmersMarketFailureLogBecomesAnEbtFailureLogWithItsAuditNamesSwapped()
        Dim creator As New AppUser With {.UserName = "lm-creator"}, editor As New AppUser With {.UserName = "lm-editor"}
        Dim log As New FarmersMarketEBTEBAFailureLog With {.ID = 880030, .FamilyID = 51, .ctEBTErrorCodeID = 9, .IsCreate = True,
            .CreatedByUser = creator, .LastModifiedByAppUser = editor, .ErrorDateTime = #3/4/2024#}

        Dim converted = log.ConvertToEBTEBAFailureLog()

        Assert.Equal(880030, converted.ID)
        ' FamilyID and ErrorDateTime are nullable on the converted log, hence .Value.
        Assert.Equal(51, converted.FamilyID.Value)
        Assert.Equal(9, converted.ctEBTErrorCodeID)
        Assert.True(converted.IsCreate)
        Assert.Equal(#3/4/2024#, converted.ErrorDateTime.Value)
        ' The property names swap between the two types: CreatedByUser becomes CreatedByAppUser
        ' and LastModifiedByAppUser becomes LastModifiedByUser. The same user objects are carried
        ' across, not copies.
        Assert.Same(creator, converted.CreatedByAppUser)
        Assert.Same(editor, converted.LastModifiedByUser)
    End Sub

End Class
