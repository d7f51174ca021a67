' Models one inventory audit of a vendor as a serializable record: dates, visiting staff, lookup
' IDs, and child lists of detail lines, reports and scanned documents. Lookup objects are resolved
' lazily from the shared configuration by their ID columns, and the Vendor setter keeps the
' vendor's InventoryAudits collection and VendorID in step with the reference. The summary methods
' recompute values on each detail line from calculations or supplied summary rows and report
' whether any stored value changed. Shared methods pass queries and saves to the vendor data
' service, and the CanAdd helpers check a list of summary items for an existing UPC, subcategory
' or category. Violations raised from the audit are stamped with this audit as their triggering
' event, and the cached list of unassessed violations is reset after each save or delete.
Imports Tormevo.Utilities
Imports Tormevo.Model.Lookup

<System.Runtime.Serialization.DataContract()> _
Public Class InventoryAudit
    Inherits ModelBase
    Implements IViolationTriggeringEvent

#Region " Construction "

    Public Sub New()
        ' Only new instances get this stamp; the data contract serializer does not run
        ' constructors, so deserialized audits keep whatever OpenedDate was sent.
        OpenedDate = TormevoDateTime.Now
    End Sub

#End Region

#Region " Serialized DataMembers "

    <System.Runtime.Serialization.DataMember()> _
    Public Property OpenedDate() As DateTime?

    <System.Runtime.Serialization.DataMember()> _
    Public Property VendorID() As Integer

    <System.Runtime.Serialization.DataMember()> _
    Public Property VisitingStaff1ID() As Integer?

    <System.Runtime.Serialization.DataMember()> _
    Public Property Date1() As DateTime?

    <System.Runtime.Serialization.DataMember()> _
    Public Property VisitingStaff2ID() As Integer?

    <System.Runtime.Serialization.DataMember()> _
    Public Property Date2() As DateTime?

    <System.Runtime.Serialization.DataMember()> _
    Public Property IsFirstAuditCompleted() As Boolean?

    ''' <summary>
    ''' Selects which summary rows supply each detail's price factor in
    ''' UpdateRedemptionSummaryFields, and must be Redemption or PriceSurvey for
    ''' CanUpdateSummaryFields to return True.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Property lkInventoryAuditDataSourceID() As Integer?

    ''' <summary>
    ''' Passed as-is to GetPriceFactor on the matched summary row, so it picks which price level a
    ''' detail's price factor comes from.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Property lkInventoryAuditPriceFactorLevelID() As Integer?

    ''' <summary>
    ''' Once this has a value, CanUpdateSummaryFields returns False whatever the other fields hold.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Property CompletedDate() As DateTime?

    <System.Runtime.Serialization.DataMember()> _
    Public Property CompletedByAppUserID() As Integer?

    ''' <summary>
    ''' Backing ID for the InventoryAuditStatus lookup property; the property setter writes it.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Property lkInventoryAuditStatusID() As Integer?

    <System.Runtime.Serialization.DataMember()> _
    Public Property CompletedByOutsideAgency() As Boolean?

    <System.Runtime.Serialization.DataMember()> _
    Public Property lkInventoryAuditAssessmentID() As Integer?

    ''' <summary>
    ''' GetComments only queries the service when this is greater than zero.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Property CommentThreadID() As Integer?

    <System.Runtime.Serialization.DataMember()> _
    Public Property ScannedDocuments As IList(Of InventoryAuditToScannedDocument)
        Get
            ' Created on first read, so callers never see Nothing, including after
            ' deserialization, which skips the constructor and field initializers.
            If m_ScannedDocuments Is Nothing Then m_ScannedDocuments = New List(Of InventoryAuditToScannedDocument)
            Return m_ScannedDocuments
        End Get
        Private Set(value As IList(Of InventoryAuditToScannedDocument))
            ' ToList stores a new list, so later changes to the collection passed in do not reach
            ' this audit.
            m_ScannedDocuments = value.ToList()
        End Set
    End Property
    Private m_ScannedDocuments As List(Of InventoryAuditToScannedDocument)

    <System.Runtime.Serialization.DataMember()> _
    Public Property InventoryAuditDetails As List(Of InventoryAuditDetail)
        Get
            If m_InventoryAuditDetails Is Nothing Then m_InventoryAuditDetails = New List(Of InventoryAuditDetail)
            Return m_InventoryAuditDetails
        End Get
        Set(value As List(Of InventoryAuditDetail))
            ' The caller's list is stored by reference, so both sides share it; assigning Nothing
            ' makes the next read create a fresh empty list.
            m_InventoryAuditDetails = value
        End Set
    End Property
    Protected m_InventoryAuditDetails As List(Of InventoryAuditDetail)

    <System.Runtime.Serialization.DataMember()> _
    Public Property InventoryAuditReports As List(Of InventoryAuditReport)
        Get
            If m_InventoryAuditReports Is Nothing Then m_InventoryAuditReports = New List(Of InventoryAuditReport)
            Return m_InventoryAuditReports
        End Get
        Set(value As List(Of InventoryAuditReport))
            m_InventoryAuditReports = value
        End Set
    End Property
    Protected m_InventoryAuditReports As List(Of InventoryAuditReport)


#End Region

#Region " Related Entity Properties "

    Public Overridable Property Vendor() As Vendor
        Get
            Return _Vendor
        End Get
        Set(ByVal value As Vendor)
            ' Assigning the same reference again does nothing, which avoids a needless fixup pass
            ' over the vendor's collection.
            If Not _Vendor Is value Then
                Dim previousValue As Vendor = _Vendor
                _Vendor = value
                ' The old vendor is passed so FixupVendor can detach this audit from it after the
                ' field already points at the new one.
                FixupVendor(previousValue)
            End If
        End Set
    End Property
    Private _Vendor As Vendor

    Public Overridable Property VendorViolations() As ICollection(Of VendorViolation)
        Get
            If _VendorViolations Is Nothing Then
                ' Created on first read; assigning Nothing through the setter just makes the next
                ' read create a new empty FixupCollection.
                _VendorViolations = New FixupCollection(Of VendorViolation)
            End If
            Return _VendorViolations
        End Get
        Set(ByVal value As ICollection(Of VendorViolation))
            _VendorViolations = value
        End Set
    End Property
    Private _VendorViolations As ICollection(Of VendorViolation)

#End Region

#Region " Lookups "

    Public Property InventoryAuditStatus As InventoryAuditStatus
        Get
            ' Looks the status up once and caches it. A Nothing ID makes the comparison Nothing,
            ' which If treats as False, so the getter returns Nothing. Single throws when no
            ' configured status, or more than one, has the ID. Once cached, changing
            ' lkInventoryAuditStatusID directly does not refresh this object.
            If _InventoryAuditStatus Is Nothing AndAlso lkInventoryAuditStatusID <> 0 Then
                Me._InventoryAuditStatus = Configuration.Current.InventoryAuditStatuses.Where(Function(_Item) _Item.ID = lkInventoryAuditStatusID).Single()
            End If
            Return Me._InventoryAuditStatus
        End Get
        Set(value As InventoryAuditStatus)
            Me._InventoryAuditStatus = value
            ' Keeps the ID column matching the object; value must not be Nothing because its ID is
            ' read.
            Me.lkInventoryAuditStatusID = value.ID
        End Set
    End Property
    Private _InventoryAuditStatus As InventoryAuditStatus = Nothing


    Public Property InventoryAuditAssessment As InventoryAuditAssessment
        Get
            ' Same lazy, cached lookup as the status: skipped for a Nothing or zero ID, and Single
            ' throws unless exactly one configured assessment has the ID.
            If _InventoryAuditAssessment Is Nothing AndAlso lkInventoryAuditAssessmentID <> 0 Then
                Me._InventoryAuditAssessment = Configuration.Current.InventoryAuditAssessments.Where(Function(_Item) _Item.ID = lkInventoryAuditAssessmentID).Single()
            End If
            Return Me._InventoryAuditAssessment
        End Get
        Set(value As InventoryAuditAssessment)
            Me._InventoryAuditAssessment = value
            ' Keeps lkInventoryAuditAssessmentID in step with the object assigned; a Nothing value
            ' cannot be assigned here.
            Me.lkInventoryAuditAssessmentID = value.ID
        End Set
    End Property
    Private _InventoryAuditAssessment As InventoryAuditAssessment = Nothing

#End Region

#Region " Convenience Methods "

    ''' <summary>
    ''' Convert an InventoryAudit to an InventoryAuditRedemptionFilter
    ''' </summary>
    Public Shared Widening Operator CType(InventoryAudit As InventoryAudit) As InventoryAuditRedemptionFilter
        ' A Nothing audit converts to an empty filter instead of failing, so the conversion can be
        ' applied to an unset variable.
        Dim Filter As New InventoryAuditRedemptionFilter
        If Not InventoryAudit Is Nothing Then
            ' Filter data is taken from the audit header first and then from its detail lines; the
            ' details getter never yields Nothing.
            Filter.AddFilterDataFrom(InventoryAudit)
            Filter.AddFilterDataFrom(InventoryAudit.InventoryAuditDetails)
        End If
        Return Filter
    End Operator

    ''' <summary>
    ''' Keeps both sides of the vendor link consistent: the audit leaves the old vendor's list,
    ''' joins the new vendor's list once, and takes the new vendor's ID. Setting Vendor to Nothing
    ''' only detaches it and leaves VendorID as it was.
    ''' </summary>
    Private Sub FixupVendor(ByVal previousValue As Vendor)
        If previousValue IsNot Nothing AndAlso previousValue.InventoryAudits.Contains(Me) Then
            previousValue.InventoryAudits.Remove(Me)
        End If
        If Me.Vendor IsNot Nothing Then
            ' The Contains checks keep this audit from appearing twice in a vendor's list when the
            ' setter runs more than once.
            If Not Me.Vendor.InventoryAudits.Contains(Me) Then
                Me.Vendor.InventoryAudits.Add(Me)
            End If
            ' Only assigns when the ID differs, so an already matching VendorID is left untouched.
            If Not Equals(VendorID, Me.Vendor.ID) Then
                VendorID = Me.Vendor.ID
            End If
        End If
    End Sub

    Public Overrides Sub ClearModelFields(Optional ByVal TreatAsNew As Boolean = True)
        MyBase.ClearModelFields(TreatAsNew)
        ' Writes the field directly because the ScannedDocuments setter is private and would copy
        ' the list.
        Me.m_ScannedDocuments = New List(Of InventoryAuditToScannedDocument)
        ' Resetting to an empty list, not Nothing, means UnassessedVendorViolations returns this
        ' empty list and does not reload until SaveViolations or DeleteUnassessedVendorViolations
        ' clears it.
        Me.m_UnassessedVendorViolations = New List(Of VendorViolation)
        ' Child lists become empty rather than Nothing, so getters and TotalOverRedeemedPrice keep
        ' working on the cleared audit.
        Me.m_InventoryAuditDetails = New Generic.List(Of InventoryAuditDetail)
        Me.m_InventoryAuditReports = New Generic.List(Of InventoryAuditReport)
    End Sub

    ''' <summary>
    ''' Expresses the business rule for when an Inventory Audit's summary fields can be updated
    ''' </summary>
    Public Function CanUpdateSummaryFields() As Boolean
        ' True only while the audit is not completed, both visit dates are set, the data source is
        ' Redemption or PriceSurvey, and the price factor level is High, Average or Low. A Nothing
        ' ID becomes the integer default before the IsIn check.
        Return Not CompletedDate.HasValue AndAlso
            Date1.HasValue AndAlso
            Date2.HasValue AndAlso
            lkInventoryAuditDataSourceID.GetValueOrDefault.IsIn(InventoryAuditDataSourceEnum.Redemption, InventoryAuditDataSourceEnum.PriceSurvey) AndAlso
            lkInventoryAuditPriceFactorLevelID.GetValueOrDefault.IsIn(InventoryAuditPriceFactorLevelEnum.High, InventoryAuditPriceFactorLevelEnum.Average, InventoryAuditPriceFactorLevelEnum.Low)
    End Function

    ''' <summary>
    ''' Updates the invoice summary fields of every child detail item, returning whether any values actually changed
    ''' </summary>
    Public Function UpdateInvoiceSummaryFields() As Boolean
        ' The function name serves as the result variable; it starts False and is only ever ORed
        ' toward True.
        UpdateInvoiceSummaryFields = False
        For Each Detail In Me.InventoryAuditDetails
            ' Both calculated values may be Nothing; each is stored as zero in that case.
            Dim InvoiceQuantity = Detail.CalculatedInvoiceQuantity()
            Dim InvoicedTotal = Detail.CalculatedInvoicedTotal()
            ' A change is flagged when a stored value is missing or differs from the recalculated
            ' one, with a Nothing result compared as zero. Example: stored InvoiceQuantity 5
            ' against a calculated Nothing compares 5 with 0, so the result becomes True and 0 is
            ' stored.
            UpdateInvoiceSummaryFields = UpdateInvoiceSummaryFields OrElse
                Not Detail.InvoiceQuantity.HasValue OrElse Not Detail.InvoicedTotal.HasValue OrElse
                Not Detail.InvoiceQuantity.Value = InvoiceQuantity.GetValueOrDefault OrElse Not Detail.InvoicedTotal.Value = InvoicedTotal.GetValueOrDefault
            ' The values are written on every pass whether or not they changed; the return value
            ' only reports the difference.
            Detail.InvoiceQuantity = InvoiceQuantity.GetValueOrDefault
            Detail.InvoicedTotal = InvoicedTotal.GetValueOrDefault
        Next
    End Function

    ''' <summary>
    ''' Updates the redemption summary fields of every child detail item, returning whether any values actually changed
    ''' </summary>
    Public Function UpdateRedemptionSummaryFields(ByVal RedemptionSummaryRows As IEnumerable(Of InventoryAuditRedemptionSummaryRow), ByVal PriceSurveySummaryRows As IEnumerable(Of InventoryAuditRedemptionSummaryRow)) As Boolean
        UpdateRedemptionSummaryFields = False
        Dim RedemptionRows As List(Of InventoryAuditRedemptionSummaryRow)
        Dim PriceSurveyRows As List(Of InventoryAuditRedemptionSummaryRow)
        ' A Nothing argument counts as no rows, so every detail then gets a RedeemedTotal of zero.
        ' ToList also makes the rows enumerate once rather than once per detail.
        If RedemptionSummaryRows Is Nothing Then RedemptionRows = New List(Of InventoryAuditRedemptionSummaryRow) Else RedemptionRows = RedemptionSummaryRows.ToList
        If PriceSurveySummaryRows Is Nothing Then PriceSurveyRows = New List(Of InventoryAuditRedemptionSummaryRow) Else PriceSurveyRows = PriceSurveySummaryRows.ToList
        For Each Detail In Me.InventoryAuditDetails
            ' Rows match on subcategory plus UPC, with a Nothing UPC on either side compared as
            ' zero, so a subcategory-level detail matches a row without a UPC. With duplicate
            ' keys, the first row wins.
            Dim RedemptionMatch = RedemptionRows.FirstOrDefault(Function(r) r.FoodSubCategoryID = Detail.FoodSubCategoryID AndAlso r.UpcID.GetValueOrDefault = Detail.UPCID.GetValueOrDefault)
            If RedemptionMatch IsNot Nothing AndAlso (Not Detail.RedeemedTotal.HasValue OrElse Not Detail.RedeemedTotal.Value = RedemptionMatch.RedeemedTotal.GetValueOrDefault) Then
                'The redemption matches a row for the same food subcategory id and (if not null) the same UPC Id
                UpdateRedemptionSummaryFields = True
                ' A Nothing total on the matched row is stored as zero.
                Detail.RedeemedTotal = RedemptionMatch.RedeemedTotal.GetValueOrDefault
            ElseIf RedemptionMatch Is Nothing AndAlso (Not Detail.RedeemedTotal.HasValue OrElse Not Detail.RedeemedTotal.Value = 0D) Then
                'No values were found for this line in the redemption summary data
                UpdateRedemptionSummaryFields = True
                ' Example: a detail holding 12.50 with no matching row gets 0 and the method
                ' returns True.
                Detail.RedeemedTotal = 0
            End If
            ' Uses the same subcategory and UPC key as the redemption match.
            Dim PriceSurveyMatch = PriceSurveyRows.FirstOrDefault(Function(r) r.FoodSubCategoryID = Detail.FoodSubCategoryID AndAlso r.UpcID.GetValueOrDefault = Detail.UPCID.GetValueOrDefault)
            ' The price factor comes from the other data source. Redemption audits use the
            ' price survey rows, and PriceSurvey audits use the redemption rows. A Nothing data
            ' source ID compares as not equal and falls to the Else branch.
            If Me.lkInventoryAuditDataSourceID = InventoryAuditDataSourceEnum.Redemption Then
                ' GetPriceFactor is called once to compare and once more to store; both calls take
                ' the audit's price factor level, which may be Nothing.
                If PriceSurveyMatch IsNot Nothing AndAlso (Not Detail.PriceFactor.HasValue OrElse Not Detail.PriceFactor.Value = PriceSurveyMatch.GetPriceFactor(Me.lkInventoryAuditPriceFactorLevelID)) Then
                    UpdateRedemptionSummaryFields = True
                    Detail.PriceFactor = PriceSurveyMatch.GetPriceFactor(Me.lkInventoryAuditPriceFactorLevelID)
                ElseIf PriceSurveyMatch Is Nothing AndAlso (Not Detail.PriceFactor.HasValue OrElse Not Detail.PriceFactor.Value = 0D) Then
                    UpdateRedemptionSummaryFields = True
                    ' No price survey row for this line means a price factor of zero.
                    Detail.PriceFactor = 0
                End If
            ElseIf Me.lkInventoryAuditDataSourceID = InventoryAuditDataSourceEnum.PriceSurvey Then
                ' Mirrors the Redemption branch with the roles of the two row sets swapped.
                If RedemptionMatch IsNot Nothing AndAlso (Not Detail.PriceFactor.HasValue OrElse Not Detail.PriceFactor.Value = RedemptionMatch.GetPriceFactor(Me.lkInventoryAuditPriceFactorLevelID)) Then
                    UpdateRedemptionSummaryFields = True
                    Detail.PriceFactor = RedemptionMatch.GetPriceFactor(Me.lkInventoryAuditPriceFactorLevelID)
                ElseIf RedemptionMatch Is Nothing AndAlso (Not Detail.PriceFactor.HasValue OrElse Not Detail.PriceFactor.Value = 0D) Then
                    UpdateRedemptionSummaryFields = True
                    Detail.PriceFactor = 0
                End If
            Else
                ' With a data source that is neither value, every detail's price factor is forced
                ' to zero.
                If Not Detail.PriceFactor.HasValue OrElse Not Detail.PriceFactor.Value = 0D Then
                    UpdateRedemptionSummaryFields = True
                    Detail.PriceFactor = 0
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Calculates the Total Over-Redeemed Price for all Inventory Audit Detail Line Items
    ''' </summary>
    ''' <remarks>
    ''' Contains no business logic of its own, it simply encapsulates a calculation to avoid clutter.
    ''' </remarks>
    Public Function TotalOverRedeemedPrice() As Decimal
        If Me.InventoryAuditDetails IsNot Nothing Then
            ' Adds OverRedeemedPrice across all detail lines; an empty list gives 0.
            Return Me.InventoryAuditDetails.Sum(Function(iad) iad.OverRedeemedPrice)
        Else
            Return 0D
        End If
    End Function

#Region " Data Services - Collections "

    ''' <summary>
    ''' Inserts or updates all changes to the inventory audit
    ''' </summary>
    Public Shared Function InsertOrUpdateInventoryAudit(ByVal InvestigationID As Integer, ByVal InventoryAudit As InventoryAudit) As InventoryAudit
        ' Forwards the investigation ID unchanged; Close calls this with 0.
        Return DataServicesFactory.GetVendorDataservice.InsertOrUpdateInventoryAudit(InvestigationID, InventoryAudit)
    End Function

    ''' <summary>
    ''' Locates and then instantiates the open product inventory audit for the given vendor
    ''' </summary>
    Public Shared Function GetOpenedInventoryAudit(ByVal VendorID As Integer) As InventoryAuditAndSummaryData
        ' Returns the audit wrapped with its summary data, as produced by the vendor data service.
        Return DataServicesFactory.GetVendorDataservice.GetOpenedInventoryAudit(VendorID)
    End Function

    ''' <summary>
    ''' Locates and then instantiates the product inventory audit with the given id
    ''' </summary>
    Public Shared Function GetInventoryAudit(ByVal InventoryAuditID As Integer) As InventoryAuditAndSummaryData
        Return DataServicesFactory.GetVendorDataservice.GetInventoryAudit(InventoryAuditID)
    End Function

    Public Function GetComments() As List(Of Comment)
        ' Only a positive thread ID reaches the service; otherwise a new empty list comes back, so
        ' callers need not check for Nothing.
        If Me.CommentThreadID.GetValueOrDefault > 0 Then
            Return DataServicesFactory.GetCommonDataservice.GetComments(Me.CommentThreadID.GetValueOrDefault)
        Else
            Return New List(Of Comment)
        End If
    End Function

#End Region

    Public Shared Function GetInventoryAuditRedemptionRows(ByVal filter As InventoryAuditRedemptionFilter) As List(Of InventoryAuditRedemptionRow)
        ' Thin pass-through; the filter is usually built by the widening conversion from an audit.
        Return DataServicesFactory.GetVendorDataservice.GetInventoryAuditRedemptionData(filter)
    End Function

    Public Shared Function GetInventoryAuditUpcList(ByVal FoodSubcategoryID As Integer) As List(Of UPC)
        Dim Filter As New InventoryAuditRedemptionFilter
        ' A filter holding only this one subcategory ID scopes the UPC query to that subcategory.
        Filter.FoodSubCategoryIds = New List(Of Integer)({FoodSubcategoryID})
        Return DataServicesFactory.GetVendorDataservice.GetInventoryAuditUPCList(Filter)
    End Function

    Public Shared Function GetInventoryAuditValidationSummaryData(ByVal filter As InventoryAuditRedemptionFilter) As InventoryAuditAndSummaryData
        ' Thin pass-through to the vendor data service for validation summary data matching the
        ' filter.
        Return DataServicesFactory.GetVendorDataservice.GetInventoryAuditValidationSummaryData(filter)
    End Function

    ''' <summary>
    ''' Determines whether the given UPC can be added to the given InventoryAuditDetail collection
    ''' </summary>
    Public Shared Function CanAddUpcByID(ByVal UpcID As Integer?, ByVal Items As List(Of UPCSummaryItem)) As Boolean
        ' A Nothing, zero or negative UPC ID can never be added. Otherwise it is allowed unless an
        ' item already carries that UPC. Example: UpcID 7 with items holding UPCs 3 and 7 returns
        ' False. Each item's UPC must be non-Nothing.
        If Not UpcID.GetValueOrDefault > 0 Then Return False
        If Items Is Nothing OrElse Items.Count = 0 Then
            Return True
        Else
            Return Not Items.Any(Function(i) i.UPC.ID = UpcID.Value)
        End If
    End Function

    Private Shared Function IsFoodCategorySelected(ByVal item As UPCSummaryItem, ByVal FoodCategoryID As Integer?) As Boolean
        ' Checks both the item's own subcategory and its broadband subcategory for membership in
        ' the category. FoodCategoryID.Value throws on Nothing, so callers pass only IDs already
        ' checked as positive.
        If item.FoodSubCategory IsNot Nothing AndAlso item.FoodSubCategory.FoodCategoryID = FoodCategoryID.Value Then
            Return True
        ElseIf item.BroadbandFoodSubCategory IsNot Nothing AndAlso item.BroadbandFoodSubCategory.FoodCategoryID = FoodCategoryID.Value Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Shared Function IsBroadbandSelected(ByVal item As UPCSummaryItem, ByVal FoodCategoryID As Integer?) As Boolean
        ' Like IsFoodCategorySelected, but a slot only counts when its subcategory is flagged
        ' broadband.
        If item.FoodSubCategory IsNot Nothing AndAlso item.FoodSubCategory.IsBroadband AndAlso item.FoodSubCategory.FoodCategoryID = FoodCategoryID.Value Then
            Return True
        ElseIf item.BroadbandFoodSubCategory IsNot Nothing AndAlso item.BroadbandFoodSubCategory.IsBroadband AndAlso item.BroadbandFoodSubCategory.FoodCategoryID = FoodCategoryID.Value Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Shared Function IsFoodSubCategorySelected(ByVal item As UPCSummaryItem, ByVal FoodSubcategoryID As Integer?) As Boolean
        ' Matches the subcategory ID against either subcategory slot of the item.
        If item.FoodSubCategory IsNot Nothing AndAlso item.FoodSubCategory.ID = FoodSubcategoryID.Value Then
            Return True
        ElseIf item.BroadbandFoodSubCategory IsNot Nothing AndAlso item.BroadbandFoodSubCategory.ID = FoodSubcategoryID.Value Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Determines whether the given SubCategory can be added to the given InventoryAuditDetail collection
    ''' </summary>
    Public Shared Function CanAddFoodSubCategoryByID(ByVal FoodCategoryID As Integer?, ByVal FoodSubCategoryID As Integer?, ByVal Items As List(Of UPCSummaryItem)) As Boolean
        ' Both IDs must be positive before any list check, which also keeps the helpers' .Value
        ' calls from throwing.
        If Not FoodCategoryID.GetValueOrDefault > 0 OrElse Not FoodSubCategoryID.GetValueOrDefault > 0 Then
            Return False
        ElseIf Items Is Nothing OrElse Items.Count = 0 Then
            Return True
        Else
            'Check whether a broadband subcategory of the category or the subcategory itself was already added
            Dim BroadbandAddedForFoodCategory As Boolean = Items.Any(Function(item) IsBroadbandSelected(item, FoodCategoryID))
            ' Example: if the items already hold a broadband subcategory of category 4, adding any
            ' subcategory of category 4 returns False even when its own ID is absent.
            Dim SubCategoryAddedAsFoodSubCategory As Boolean = Items.Any(Function(item) IsFoodSubCategorySelected(item, FoodSubCategoryID))

            'If neither is already here
            Return Not BroadbandAddedForFoodCategory AndAlso Not SubCategoryAddedAsFoodSubCategory
        End If
    End Function

    ''' <summary>
    ''' Determines whether the given Category can be added to the given InventoryAuditDetail collection
    ''' </summary>
    Public Shared Function CanAddFoodCategoryByID(ByVal FoodCategoryID As Integer?, ByVal Items As List(Of UPCSummaryItem)) As Boolean
        ' A Nothing or non-positive category ID is rejected; an empty or Nothing list accepts any
        ' positive ID.
        If Not FoodCategoryID.GetValueOrDefault > 0 Then
            Return False
        ElseIf Items Is Nothing OrElse Items.Count = 0 Then
            Return True
        Else
            'Check whether the category was already added (ie am I dragging in a subcategory that is a subcategory of a category that is already here)
            Return Not Items.Any(Function(item) IsFoodCategorySelected(item, FoodCategoryID))
        End If
    End Function

    Public Sub Close() Implements IViolationTriggeringEvent.Close
        ' Closing saves the audit through the insert-or-update path with an investigation ID of 0.
        InsertOrUpdateInventoryAudit(0, Me)
    End Sub

    ''' <summary>
    ''' Each violation gets a new TriggeringEvent pointing at this audit's type and ID and is then
    ''' saved one at a time, so this audit needs its ID before the call.
    ''' </summary>
    Public Sub SaveViolations(VendorViolations As List(Of VendorViolation))
        For Each vv As VendorViolation In VendorViolations
            With vv
                .TriggeringEvent = New TriggeringEvent
                .TriggeringEvent.TriggeringEventTypeId = TriggeringEvent.TriggeringEventType.InventoryAudit
                .TriggeringEvent.TriggeringEventId = Me.ID
                vv = vv.Save
            End With
        Next
        ' Clears the cache so the next read of UnassessedVendorViolations loads fresh data from
        ' the service.
        Me.m_UnassessedVendorViolations = Nothing
    End Sub

    Public Function GetAssessedVendorViolations() As List(Of VendorViolation)
        ' Queries on every call; unlike UnassessedVendorViolations, nothing is cached.
        Return VendorViolation.GetAssessedVendorViolationsForInventoryAudit(Me.ID)
    End Function

    Public Function GetUnassessedVendorViolations() As List(Of VendorViolation)
        ' Uncached query; the property UnassessedVendorViolations returns the cached copy instead.
        Return VendorViolation.GetUnassessedVendorViolationsForInventoryAudit(Me.ID)
    End Function

    Public Sub DeleteUnassessedVendorViolations(VendorViolations As List(Of VendorViolation))
        ' Deletes by this audit's ID, not by the entries of the list passed in.
        VendorViolation.DeleteUnassessedVendorViolationsForInventoryAudit(Me.ID)
        ' Reset so the next property read reloads from the service instead of returning deleted
        ' violations.
        Me.m_UnassessedVendorViolations = Nothing
    End Sub

#End Region

#Region " Computed Properties "

    Public ReadOnly Property TriggeringEventId As Integer
        Get
            ' The audit's own ID identifies it as a triggering event, matching the ID
            ' SaveViolations stamps on each violation.
            Return Me.ID
        End Get
    End Property

    Public ReadOnly Property TriggeringEventTypeId As TriggeringEvent.TriggeringEventType
        Get
            ' Always the InventoryAudit event type, matching the type SaveViolations assigns.
            Return TriggeringEvent.TriggeringEventType.InventoryAudit
        End Get
    End Property

    Public ReadOnly Property UnassessedVendorViolations As List(Of VendorViolation)
        Get
            ' Loaded once per instance. Only SaveViolations and DeleteUnassessedVendorViolations
            ' reset the cache, so changes made elsewhere are not seen until then.
            If m_UnassessedVendorViolations Is Nothing Then
                ' Loaded by this audit's ID on the first read after construction or after either
                ' reset.
                m_UnassessedVendorViolations = VendorViolation.GetUnassessedVendorViolationsForInventoryAudit(Me.ID)
            End If
            Return m_UnassessedVendorViolations
        End Get
    End Property
    Private m_UnassessedVendorViolations As List(Of VendorViolation)

#End Region

End Class
