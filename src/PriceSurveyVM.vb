' Wraps a price survey record for data binding and validation, and converts it to and from the
' PriceSurvey entity through the two CType operators. The static methods load, create, copy, save
' and submit surveys; each converts between the two types and calls PreparePriceSurvey to attach
' the vendor's peer group and NTE prices to the UPC lines. Property setters raise change
' notifications. The setters for SurveyDate and EffectiveDate also re-run validation, so their
' Invalid and ValidationMessages properties stay current. Errors found on the child items are
' copied up into this object's ValidationErrors when "Items" is validated.
Option Infer On
Imports System.Runtime.Serialization

Partial Public Class PriceSurveyVM
    Inherits ModelBaseWithBindingNotification

#Region "Properties"
    <DataMember()>
    Public Property VendorID As Integer?
        Get
            Return m_VendorID
        End Get
        Set(value As Integer?)
            ' Object.Equals compares the boxed nullable values, so assigning the same ID, or
            ' Nothing over Nothing, raises no notification.
            If Not Object.Equals(m_VendorID, value) Then
                m_VendorID = value
                RaisePropertyChanged("VendorID")
            End If
        End Set
    End Property
    Dim m_VendorID As Integer?

    <DataMember()>
    Public Property PeerGroupID As Integer?
        Get
            Return m_PeerGroupID
        End Get
        Set(value As Integer?)
            If Not Object.Equals(m_PeerGroupID, value) Then
                m_PeerGroupID = value
                RaisePropertyChanged("PeerGroupID")
            End If
        End Set
    End Property
    Dim m_PeerGroupID As Integer?

    <DataMember()>
    Public Property SurveyDate As Date?
        Get
            Return m_SurveyDate
        End Get
        Set(value As Date?)
            If Not Object.Equals(m_SurveyDate, value) Then
                m_SurveyDate = value

                ' Validation runs before the notification, so SurveyDateInvalid and
                ' SurveyDateValidationMessages already reflect the new value when bindings re-read
                ' them.
                Validate("SurveyDate")
                RaisePropertyChanged("SurveyDate", "SurveyDateInvalid", "SurveyDateValidationMessages")
            End If
        End Set
    End Property
    Dim m_SurveyDate As Date?

    <DataMember()>
    Public Property EffectiveDate As Date?
        Get
            Return m_EffectiveDate
        End Get
        Set(value As Date?)
            If Not Object.Equals(m_EffectiveDate, value) Then
                m_EffectiveDate = value

                ' The EffectiveDate check includes a data-service uniqueness lookup across this
                ' vendor and VendorIDsToCascade, so each change to this date triggers that call.
                Validate("EffectiveDate")
                RaisePropertyChanged("EffectiveDate")
                ' EffectiveDate's dependent properties are raised through a separate public method
                ' so other code can refresh them too, for example after VendorIDsToCascade changes
                ' the uniqueness result.
                RaiseEffectiveDateValidationsChanged()
            End If
        End Set
    End Property
    Dim m_EffectiveDate As Date?

    <DataMember()>
    Public Property ExpirationDate As Date?
        Get
            Return m_ExpirationDate
        End Get
        Set(value As Date?)
            If Not Object.Equals(m_ExpirationDate, value) Then
                m_ExpirationDate = value
                RaisePropertyChanged("ExpirationDate")
            End If
        End Set
    End Property
    Dim m_ExpirationDate As Date?

    <DataMember()>
    Public Property ctPriceSurveyStatusID As Integer?
        Get
            Return m_ctPriceSurveyStatusID
        End Get
        Set(value As Integer?)
            If Not Object.Equals(m_ctPriceSurveyStatusID, value) Then
                m_ctPriceSurveyStatusID = value
                RaisePropertyChanged("ctPriceSurveyStatusID")
            End If
        End Set
    End Property
    Dim m_ctPriceSurveyStatusID As Integer?

    <DataMember()>
    Public Property ctPriceSurveyStatusName As String
        Get
            Return m_ctPriceSurveyStatusName
        End Get
        Set(value As String)
            If Not Object.Equals(m_ctPriceSurveyStatusName, value) Then
                m_ctPriceSurveyStatusName = value
                RaisePropertyChanged("ctPriceSurveyStatusName")
            End If
        End Set
    End Property
    Dim m_ctPriceSurveyStatusName As String

    <DataMember()>
    Public Property UploadFileName As String
        Get
            Return m_UploadFileName
        End Get
        Set(value As String)
            If Not Object.Equals(m_UploadFileName, value) Then
                m_UploadFileName = value
                ' IsUploadFileNameVisible is derived from UploadFileName, so it is raised in the
                ' same notification.
                RaisePropertyChanged("UploadFileName", "IsUploadFileNameVisible")
            End If
        End Set
    End Property
    Dim m_UploadFileName As String

    <DataMember()>
    Public Property IsVendorSubmitted As Boolean?
        Get
            Return m_IsVendorSubmitted
        End Get
        Set(value As Boolean?)
            If Not Object.Equals(m_IsVendorSubmitted, value) Then
                m_IsVendorSubmitted = value
                RaisePropertyChanged("IsVendorSubmitted")
            End If
        End Set
    End Property
    Dim m_IsVendorSubmitted As Boolean?

    <DataMember()>
    Public Property Items As List(Of PriceSurveyItemVM)
        Get
            ' Items is created on first read, so callers never get Nothing from the getter. The
            ' setter can still store Nothing, but the next read replaces it with an empty list.
            If m_Items Is Nothing Then
                m_Items = New List(Of PriceSurveyItemVM)
            End If
            Return m_Items
        End Get
        Set(value As List(Of PriceSurveyItemVM))
            ' List(Of T) does not override Equals, so this compares references. Passing a new list
            ' always notifies, while mutating the current list in place never does.
            If Not Object.Equals(m_Items, value) Then
                m_Items = value
                RaisePropertyChanged("Items")
            End If
        End Set
    End Property
    Dim m_Items As List(Of PriceSurveyItemVM)

    Public ReadOnly Property IsUploadFileNameVisible As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(Me.UploadFileName)
        End Get
    End Property

    Public ReadOnly Property CanManuallyAddUPC As Boolean
        Get
            ' Manual entry is allowed only while the status ID is below 2 (a missing status counts
            ' as 0), the system is not in subcategory-level survey mode, and no upload file name
            ' is set. For example, status 1 with no file gives True; status 2, or any non-blank
            ' UploadFileName, gives False.
            Return ctPriceSurveyStatusID.GetValueOrDefault(0) < 2 AndAlso
                   Not SystemConfiguration.Current.IsSubcategoryLevelPriceSurvey AndAlso
                   Not Me.IsUploadFileNameVisible
        End Get
    End Property

    Public Property IncludeLookupData As Boolean
        Get
            ' True when at least one item has the flag set. The setter pushes one value to every
            ' item, so after a set the getter returns that value, unless Items is empty, in which
            ' case it reads False.
            Return Items IsNot Nothing AndAlso Items.Where(Function(m) m.IncludeLookupData).Count > 0
        End Get
        Set(value As Boolean)
            If Items IsNot Nothing Then
                Items.ForEach(Sub(m) m.IncludeLookupData = value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' These messages are settable instance properties, so a caller can replace the text that
    ''' OnValidate adds for each rule.
    ''' </summary>
    Public Property EffectiveDateRequired As String = "Price Effective Date is a required field."
    Public Property EffectiveDateInPastNotAllowed As String = "Price Effective Date cannot be in the past."
    Public Property EffectiveDateTooFarInFuture As String = "Price Effective Date is too far into the future."
    Public Property SurveyDateRequired As String = "Price Survey Date is a required field."
    Public Property SurveyDateInFutureNotAllowed As String = "Price Survey Date cannot be in the future."
    Public Property EffectiveDateAlreadyAllocated As String = "Price Effective Date is already assigned to another price survey."

    Public ReadOnly Property SurveyDateInvalid As Boolean
        Get
            ' Errors are matched by property name in Item1. Because item errors keep their own
            ' property names when pulled up, only errors raised for this object's SurveyDate are
            ' counted here.
            Return ValidationErrors.Where(Function(m) m.Item1 = "SurveyDate").Count > 0
        End Get
    End Property
    Public ReadOnly Property SurveyDateValidationMessages As String
        Get
            Dim Delimiter As String = Environment.NewLine
            ' Joins every SurveyDate message with line breaks; with no errors the result is an
            ' empty string.
            Return String.Join(Delimiter, (From m In ValidationErrors Where m.Item1 = "SurveyDate" Select m.Item2).ToArray)
        End Get
    End Property

    Public ReadOnly Property EffectiveDateInvalid As Boolean
        Get
            Return ValidationErrors.Where(Function(m) m.Item1 = "EffectiveDate").Count > 0
        End Get
    End Property
    Public ReadOnly Property EffectiveDateValidationMessages As String
        Get
            Dim Delimiter As String = Environment.NewLine
            Return String.Join(Delimiter, (From m In ValidationErrors Where m.Item1 = "EffectiveDate" Select m.Item2).ToArray)
        End Get
    End Property

    Public ReadOnly Property IsViewDocumentsEnabled As Boolean
        Get
            ' Reads through the ScannedDocuments getter, which creates an empty list when none is
            ' set, so this is False rather than an error.
            Return Me.ScannedDocuments.Count > 0
        End Get
    End Property

    <DataMember()>
    Public Property ScannedDocuments As List(Of PriceSurveyToScannedDocument)
        Get
            If m_ScannedDocuments Is Nothing Then
                m_ScannedDocuments = New List(Of PriceSurveyToScannedDocument)
            End If
            Return m_ScannedDocuments
        End Get
        Set(value As List(Of PriceSurveyToScannedDocument))
            ' This setter skips the equality check, so every assignment raises both notifications,
            ' even when the same list is set again.
            m_ScannedDocuments = value
            RaisePropertyChanged("ScannedDocuments", "IsViewDocumentsEnabled")
        End Set
    End Property
    Dim m_ScannedDocuments As List(Of PriceSurveyToScannedDocument)

    <DataMember()>
    Public Property IsCorporate As Boolean
        Get
            Return m_IsCorporate
        End Get
        Set(value As Boolean)
            If Not Object.Equals(m_IsCorporate, value) Then
                m_IsCorporate = value
                RaisePropertyChanged("IsCorporate")
            End If
        End Set
    End Property
    Dim m_IsCorporate As Boolean

    <DataMember()>
    Public Property VendorIDsToCascade As List(Of Integer)
        Get
            Return m_VendorIDsToCascade
        End Get
        Set(value As List(Of Integer))
            If Not Object.Equals(m_VendorIDsToCascade, value) Then
                m_VendorIDsToCascade = value
                RaisePropertyChanged("VendorIDsToCascade")
            End If
        End Set
    End Property
    Dim m_VendorIDsToCascade As List(Of Integer)

#End Region

#Region "Casting functions"
    ''' <summary>
    ''' Narrowing because loading may hit the data service, refetching UPC lines and peer group
    ''' prices. A Nothing input yields an empty view model rather than Nothing.
    ''' </summary>
    Public Shared Narrowing Operator CType(PriceSurvey As PriceSurvey) As PriceSurveyVM
        Dim ReturnValue As New PriceSurveyVM
        If PriceSurvey IsNot Nothing Then
            ReturnValue.ID = PriceSurvey.ID
            ReturnValue.VendorID = PriceSurvey.VendorID
            ReturnValue.SurveyDate = PriceSurvey.SurveyDate
            ReturnValue.EffectiveDate = PriceSurvey.EffectiveDate
            ReturnValue.ExpirationDate = PriceSurvey.ExpirationDate
            ReturnValue.ctPriceSurveyStatusID = PriceSurvey.PriceSurveyStatusID
            ReturnValue.UploadFileName = PriceSurvey.UploadFilename
            ReturnValue.IsVendorSubmitted = PriceSurvey.IsVendorSubmitted
            ' An unset CreatedDate is replaced with TormevoDateTime.Now, because that date is then
            ' used below to pick the vendor's peer group assignment.
            ReturnValue.CreatedDate = If(PriceSurvey.CreatedDate = Date.MinValue, TormevoDateTime.Now, PriceSurvey.CreatedDate)
            ReturnValue.CreatedByAppUserID = PriceSurvey.CreatedByAppUserID
            ReturnValue.LastModifiedDate = PriceSurvey.LastModifiedDate
            ReturnValue.LastModifiedByAppUserID = PriceSurvey.LastModifiedByAppUserID

            Try
                ' Any exception from reading the status display is swallowed, which leaves
                ' ctPriceSurveyStatusName as Nothing.
                ReturnValue.ctPriceSurveyStatusName = PriceSurvey.PriceSurveyStatusDisplay
            Catch ex As Exception
                ' ignore
            End Try

            ' A positive ID marks a stored survey. An empty or missing UPC list on such a survey
            ' is refetched by ID, while a new survey with ID 0 keeps whatever lines it was given.
            Dim IsMonthlySurvey As Boolean = PriceSurvey.ID > 0
            If IsMonthlySurvey AndAlso (PriceSurvey.PriceSurveyUpcs Is Nothing OrElse PriceSurvey.PriceSurveyUpcs.Count = 0) Then
                ' - this can happen when there are no UPCs attached to the survey; refetch
                PriceSurvey.PriceSurveyUpcs = PriceSurveyUpc.GetPriceSurveyUpcsByPriceSurveyId(PriceSurvey.ID)
            End If
            If PriceSurvey.PriceSurveyUpcs IsNot Nothing Then
                ' The peer group is looked up for the vendor as of CreatedDate, with a missing
                ' VendorID passed as 0. Without an assignment, PeerGroupID stays Nothing and the
                ' lines are added without NTE prices being filled in.
                Dim VendorPeerGroup As PeerGroupAssignment = DataServicesFactory.GetVendorDataservice.GetVendorPeerGroupAssignment(ReturnValue.VendorID.GetValueOrDefault(0), ReturnValue.CreatedDate)
                If VendorPeerGroup IsNot Nothing Then
                    ReturnValue.PeerGroupID = VendorPeerGroup.PeerGroupID
                    PriceSurvey.PriceSurveyUpcs = PriceSurveyUpc.PopulateNTEPrices(PriceSurvey.PriceSurveyUpcs, VendorPeerGroup.PeerGroupID)
                End If
                ' Each PriceSurveyUpc is added to the PriceSurveyItemVM list through a conversion
                ' between those types.
                PriceSurvey.PriceSurveyUpcs.ToList.ForEach(Sub(m) ReturnValue.Items.Add(m))
            End If
            If ReturnValue.Items IsNot Nothing Then
                ' Items are sorted by category description, then subcategory code, UPC code and
                ' UPC description. Assigning the sorted copy replaces the list reference, so a
                ' change notification is raised.
                ReturnValue.Items = ReturnValue.Items.OrderBy(Function(m) m.FoodCategoryDescription).ThenBy(Function(m) m.FoodSubCategoryCode).ThenBy(Function(m) m.UpcCode).ThenBy(Function(m) m.UpcDescription).ToList
            End If
            ReturnValue.ScannedDocuments = PriceSurvey.ScannedDocuments
            If PriceSurvey.VendorIdsToCascade IsNot Nothing Then
                ' ToList makes a separate list, so later changes to the view model's cascade list
                ' do not touch the entity's collection.
                ReturnValue.VendorIDsToCascade = PriceSurvey.VendorIdsToCascade.ToList
            End If
        End If
        Return ReturnValue
    End Operator

    ''' <summary>
    ''' Widening, so VB assigns a PriceSurveyVM to a PriceSurvey variable without an explicit cast,
    ''' as SavePriceSurvey, SubmitPriceSurvey and Print do. Empty nullable values become defaults:
    ''' VendorID, peer group and status become 0, and both dates become Date.MinValue.
    ''' </summary>
    Public Shared Widening Operator CType(PriceSurveyVM As PriceSurveyVM) As PriceSurvey
        Dim ReturnValue As New PriceSurvey
        If PriceSurveyVM IsNot Nothing Then
            ReturnValue.ID = PriceSurveyVM.ID
            ReturnValue.VendorID = PriceSurveyVM.VendorID.GetValueOrDefault(0)
            ReturnValue.VendorPeerGroupId = PriceSurveyVM.PeerGroupID.GetValueOrDefault(0)
            ReturnValue.SurveyDate = PriceSurveyVM.SurveyDate.GetValueOrDefault(Date.MinValue)
            ReturnValue.EffectiveDate = PriceSurveyVM.EffectiveDate.GetValueOrDefault(Date.MinValue)
            ' ExpirationDate is copied as it is, so a missing expiration stays missing instead of
            ' turning into a default date.
            ReturnValue.ExpirationDate = PriceSurveyVM.ExpirationDate
            ReturnValue.PriceSurveyStatusID = PriceSurveyVM.ctPriceSurveyStatusID.GetValueOrDefault(0)
            ReturnValue.UploadFilename = PriceSurveyVM.UploadFileName
            ReturnValue.IsVendorSubmitted = PriceSurveyVM.IsVendorSubmitted
            ReturnValue.CreatedDate = PriceSurveyVM.CreatedDate
            ReturnValue.CreatedByAppUserID = PriceSurveyVM.CreatedByAppUserID
            ReturnValue.LastModifiedDate = PriceSurveyVM.LastModifiedDate
            ReturnValue.LastModifiedByAppUserID = PriceSurveyVM.LastModifiedByAppUserID

            ' add the items
            For Each Item As PriceSurveyItemVM In PriceSurveyVM.Items
                ' Lines are kept unique by UpcID. An item with no UpcID is compared as -1, so only
                ' the first item sharing a given UpcID reaches PriceSurveyUpcs.
                If Not ReturnValue.PriceSurveyUpcs.Where(Function(m) m.UpcID = Item.UpcID.GetValueOrDefault(-1)).Any Then
                    ReturnValue.PriceSurveyUpcs.Add(Item)
                End If
            Next
            ' finish up the scanned documents
            ReturnValue.ScannedDocuments = PriceSurveyVM.ScannedDocuments
            ' The same document list object is shared with the view model. Each document's
            ' back-reference and foreign key are pointed at the new entity, so both views now see
            ' those changes.
            ReturnValue.ScannedDocuments.ForEach(Sub(m) m.PriceSurvey = ReturnValue)
            ReturnValue.ScannedDocuments.ForEach(Sub(m) m.PriceSurveyID = ReturnValue.ID)
            If PriceSurveyVM.VendorIDsToCascade IsNot Nothing Then
                ReturnValue.VendorIdsToCascade = PriceSurveyVM.VendorIDsToCascade.ToList
            End If
        End If
        Return ReturnValue
    End Operator
#End Region

#Region "Methods"
    ''' <summary>
    ''' Notifies the two EffectiveDate validation properties together, as the EffectiveDate setter
    ''' needs after re-validating.
    ''' </summary>
    Public Sub RaiseEffectiveDateValidationsChanged()
        RaisePropertyChanged("EffectiveDateInvalid", "EffectiveDateValidationMessages")
    End Sub

    Public Overrides Sub ClearValidationErrors()
        ' Item errors are cleared first, so a later Items validation does not copy stale child
        ' errors back up into this object.
        Items.ForEach(Sub(m) m.ClearValidationErrors())
        MyBase.ClearValidationErrors()
    End Sub

    Public Shared Sub ClearCache()
        PriceSurveyItemVM.ClearCache()
    End Sub

    Public Shared Function PreparePriceSurvey(_PriceSurvey As PriceSurvey, IsNew As Boolean, Optional IsTemplate As Boolean = False) As PriceSurvey
        ' When no EffectiveDate is set, as for a new survey, the current time is used. Otherwise
        ' the stored CreatedDate is used. This date selects the peer group assignment and the UPC
        ' and NTE data below.
        Dim MonthlySurveyDate As Date = If(_PriceSurvey.EffectiveDate = Date.MinValue, TormevoDateTime.Now, _PriceSurvey.CreatedDate)
        Dim PeerGroupAssignment As PeerGroupAssignment = DataServicesFactory.GetVendorDataservice.GetVendorPeerGroupAssignment(_PriceSurvey.VendorID, MonthlySurveyDate)
        ' Without a peer group assignment the survey is returned unchanged: no dates are set and
        ' no UPC lines are loaded or re-priced.
        If PeerGroupAssignment IsNot Nothing Then
            _PriceSurvey.VendorPeerGroupId = PeerGroupAssignment.PeerGroupID
            _PriceSurvey.CreatedDate = MonthlySurveyDate
            If IsNew Then
                ' Both dates are set to midnight of the chosen date, marked as UTC. Only new
                ' surveys get them; saved surveys keep their stored dates.
                _PriceSurvey.EffectiveDate = DateTime.SpecifyKind(MonthlySurveyDate.Date, DateTimeKind.Utc)
                _PriceSurvey.SurveyDate = DateTime.SpecifyKind(MonthlySurveyDate.Date, DateTimeKind.Utc)
            End If

            ' New surveys are pre-filled with every UPC for the peer group only when building a
            ' template or in subcategory-level mode. Other new surveys start with no lines, to be
            ' added by AddUPCs.
            If IsNew AndAlso (IsTemplate OrElse SystemConfiguration.Current.IsSubcategoryLevelPriceSurvey) Then
                ' fetch all the UPCs for the current peer group
                _PriceSurvey.PriceSurveyUpcs = GetUPCs(PeerGroupAssignment.PeerGroupID, MonthlySurveyDate, Nothing)
            ElseIf Not IsNew Then
                ' this was committed to the table; look up the price in the table to see what the price now has; this is their opportunity to update
                _PriceSurvey.PriceSurveyUpcs = GetNTEUPCs(_PriceSurvey.PriceSurveyUpcs, PeerGroupAssignment.PeerGroupID, MonthlySurveyDate).ToList
            End If
        End If
        Return _PriceSurvey
    End Function

    ''' <summary>
    ''' Builds a fresh template survey and copies prices from the old survey onto the matching UPC
    ''' lines, matched by UpcID.
    ''' </summary>
    Public Shared Function CopyPriceSurvey(PriceSurveyID As Integer, VendorID As Integer) As PriceSurveyVM
        Dim PriceSurvey As PriceSurveyVM = GetPriceSurvey(PriceSurveyID, VendorID)
        Dim NewPriceSurvey As PriceSurveyVM = GetNewPriceSurvey(VendorID, True)
        Dim Archived As New List(Of PriceSurveyItemVM)
        For Each Item In NewPriceSurvey.Items
            Dim OldItem As PriceSurveyItemVM = (From m In PriceSurvey.Items Where m.UpcID = Item.UpcID).FirstOrDefault
            If OldItem IsNot Nothing Then
                Dim CurrentItem As Boolean = True
                ' An old line is treated as current unless it has a subcategory that is not active
                ' now. Lines without a subcategory always count as current.
                If OldItem.FoodSubCategoryID.HasValue Then
                    CurrentItem = FoodSubcategory.GetFoodSubcategory(OldItem.FoodSubCategoryID.Value).IsActiveNow
                End If
                If CurrentItem Then
                    Item.AdjustedSurveyPrice = OldItem.AdjustedSurveyPrice
                End If
                If Not SystemConfiguration.Current.IsSubcategoryLevelPriceSurvey Then
                    ' vendors may have replaced UPCs in their calendar that may not be available through the new PeerGroup assignment
                    ' exclude these; this has no effect for subcategory level surveys since they fetch the UPCs dynamically from existing peer group
                    If CurrentItem Then
                        Archived.Add(Item)
                    End If
                End If
            End If
        Next
        If Not SystemConfiguration.Current.IsSubcategoryLevelPriceSurvey Then
            NewPriceSurvey.Items = Archived
        End If
        Return NewPriceSurvey
    End Function

    Public Shared Function GetNewPriceSurvey(VendorID As Integer, Optional IsTemplate As Boolean = False) As PriceSurveyVM
        Dim PriceSurvey As New PriceSurvey With {
            .PriceSurveyStatusID = 1,
            .VendorID = VendorID
        }
        ' PreparePriceSurvey returns a PriceSurvey, which is converted to PriceSurveyVM through
        ' the Narrowing CType operator on return.
        Return PreparePriceSurvey(PriceSurvey, True, IsTemplate)
    End Function

    Public Shared Function GetPriceSurvey(PriceSurveyID As Integer, VendorID As Integer) As PriceSurveyVM
        Dim PriceSurvey As PriceSurvey = PriceSurvey.GetPriceSurvey(PriceSurveyID, VendorID)
        If PriceSurvey Is Nothing Then
            ' An unknown ID, or one not found for this vendor, yields a new, non-template survey
            ' instead of Nothing, so callers always get an object back.
            Return GetNewPriceSurvey(VendorID)
        Else
            Return PreparePriceSurvey(PriceSurvey, False)
        End If
    End Function

    Public Shared Function GetCurrentPriceSurvey(VendorID As Integer) As PriceSurveyVM
        ' GetCurrentPriceSurvey is called with Nothing as its second argument. A missing result
        ' falls back to a new survey, as in GetPriceSurvey.
        Dim PriceSurvey As PriceSurvey = PriceSurvey.GetCurrentPriceSurvey(VendorID, Nothing)
        If PriceSurvey Is Nothing Then
            Return GetNewPriceSurvey(VendorID)
        Else
            Return PreparePriceSurvey(PriceSurvey, False)
        End If
    End Function

    Public Shared Function SavePriceSurvey(PriceSurveyVM As PriceSurveyVM, CascadeToSelectedVendors As Boolean, Optional RemoveZeroPricedSurveyItems As Boolean = True) As PriceSurveyVM
        If PriceSurveyVM IsNot Nothing Then
            Dim PriceSurvey As PriceSurvey = PriceSurveyVM
            ' Save returns the stored ID. The survey is then reloaded through GetPriceSurvey, so
            ' the result carries refreshed NTE prices and server-set fields instead of the
            ' caller's object.
            Dim ID As Integer = PriceSurvey.Save(CascadeToSelectedVendors, False, RemoveZeroPricedSurveyItems)
            Dim ReturnValue As PriceSurveyVM = GetPriceSurvey(ID, PriceSurvey.VendorID)
            ' The reloaded survey's validation errors are cleared before it is returned.
            ReturnValue.ClearValidationErrors()
            Return ReturnValue
        Else
            Return Nothing
        End If
    End Function

    Public Shared Sub SubmitPriceSurvey(PriceSurveyVM As PriceSurveyVM)
        If PriceSurveyVM IsNot Nothing Then
            ' Every item's IncludeLookupData is set before the conversion to the entity.
            PriceSurveyVM.IncludeLookupData = True
            Dim PriceSurvey As PriceSurvey = PriceSurveyVM
            ' The second argument is True only when the process is not user-interactive, such as a
            ' service.
            PriceSurvey.Submit(False, Not Environment.UserInteractive)
            ' The ID is copied back so the caller's view model refers to the submitted record.
            PriceSurveyVM.ID = PriceSurvey.ID
        End If
    End Sub

    Public Overrides Sub Validate(ParamArray PropertyNames() As String)
        ' With no names, all errors are cleared first and all three groups are re-checked. With
        ' names, only those properties are validated, and errors left from other properties stay.
        If PropertyNames Is Nothing OrElse PropertyNames.Count = 0 Then
            Me.ClearValidationErrors()
            MyBase.Validate("EffectiveDate", "SurveyDate", "Items")
        Else
            MyBase.Validate(PropertyNames)
        End If
    End Sub

    Protected Overrides Sub OnValidate(PropertyName As String)
        Select Case PropertyName
            Case "SurveyDate"
                If Me.SurveyDate.IsEmpty Then
                    AddValidationError("SurveyDate", SurveyDateRequired, False)
                ElseIf (Me.SurveyDate > TormevoDate.Today) Then
                    AddValidationError("SurveyDate", SurveyDateInFutureNotAllowed, False)
                End If

            Case "EffectiveDate"
                If Me.EffectiveDate.IsEmpty Then
                    AddValidationError("EffectiveDate", EffectiveDateRequired, False)
                ElseIf Me.EffectiveDate < TormevoDate.Today Then
                    AddValidationError("EffectiveDate", EffectiveDateInPastNotAllowed, False)
                ElseIf Me.EffectiveDate > TormevoDate.Today.AddDays(SystemConfiguration.Current.PriceSurveyEffectiveDateMaxDaysInFuture) Then
                    AddValidationError("EffectiveDate", EffectiveDateTooFarInFuture, False)
                ElseIf Not ValidateEffectiveDateUnique(ID, Me.EffectiveDate, Me.VendorID.GetValueOrDefault, Me.VendorIDsToCascade) Then
                    AddValidationError("EffectiveDate", EffectiveDateAlreadyAllocated, False)
                End If

            Case "Items"
                ' validate all items within their scope
                Items.ForEach(Sub(m) m.Validate())
                ' now pull up all errors from the items to this level
                Dim ItemsWithErrors As List(Of PriceSurveyItemVM) = (From m In Me.Items Where m.ValidationErrors.Count > 0).ToList
                For Each ItemWithError As PriceSurveyItemVM In ItemsWithErrors
                    ItemWithError.ValidationErrors.ForEach(Sub(m) AddValidationError(m.Item1, m.Item2, m.Item3))
                Next

        End Select
    End Sub

    Public Function GetFoodCategories() As List(Of FoodCategory)
        ' The categories are scoped to this survey's peer group (0 when unset) as of its
        ' CreatedDate, the same date used to pick the peer group when loading.
        Return GetFoodCategories(PeerGroupID.GetValueOrDefault(0), If(Me.CreatedDate = Date.MinValue, Date.MinValue, Me.CreatedDate))
    End Function

    Public Shared Function GetFoodCategories(PeerGroupID As Integer, EffectiveDate As Date?) As List(Of FoodCategory)
        Return DataServicesFactory.GetVendorDataservice.GetPriceSurveyFoodCategories(PeerGroupID, EffectiveDate)
    End Function

    Public Function GetFoodSubCategories() As List(Of FoodSubcategory)
        Return GetFoodSubCategories(PeerGroupID.GetValueOrDefault(0), If(Me.CreatedDate = Date.MinValue, Date.MinValue, Me.CreatedDate), Nothing)
    End Function

    Public Function GetFoodSubCategories(FoodCategoryID As Integer?) As List(Of FoodSubcategory)
        Return GetFoodSubCategories(PeerGroupID.GetValueOrDefault(0), If(Me.CreatedDate = Date.MinValue, Date.MinValue, Me.CreatedDate), FoodCategoryID)
    End Function

    Public Shared Function GetFoodSubCategories(PeerGroupID As Integer, EffectiveDate As Date?, FoodCategoryID As Integer?) As List(Of FoodSubcategory)
        Return DataServicesFactory.GetVendorDataservice.GetPriceSurveyFoodSubcategories(PeerGroupID, EffectiveDate, FoodCategoryID)
    End Function

    ''' <summary>
    ''' Fetches NTE prices once for all distinct UpcIDs, rather than once per line. Each line is
    ''' then matched from that list by its UPC value. The lines are updated in place, and the same
    ''' sequence is returned.
    ''' </summary>
    Private Shared Function GetNTEUPCs(UPCs As IEnumerable(Of PriceSurveyUpc), PeerGroupID As Integer, EffectiveDate As Date?) As IEnumerable(Of PriceSurveyUpc)
        Dim FoundUPCs As List(Of Integer) = UPCs.Select(
                Function(m) m.UpcID
            ).Distinct.ToList

        ' A missing date falls back to today.
        Dim NtePriceList As List(Of NTEPrices) = NTEPrices.GetNtePrices(FoundUPCs, PeerGroupID, If(EffectiveDate.HasValue, EffectiveDate.GetValueOrDefault, TormevoDate.Today))
        For Each UPC As PriceSurveyUpc In UPCs
            UPC.NTE = NTEPrices.GetNteFromList(NtePriceList, UPC.UPC)
        Next

        Return UPCs
    End Function

    Public Shared Function GetUPCs(PeerGroupID As Integer, EffectiveDate As Date?, FoodSubcategoryID As Integer?) As List(Of PriceSurveyUpc)
        ' The service returns the peer group's UPC lines for the date, optionally limited to one
        ' subcategory. They are then priced by GetNTEUPCs before being returned.
        Dim UPCs As List(Of PriceSurveyUpc) = DataServicesFactory.GetVendorDataservice.GetPriceSurveyUPCs(PeerGroupID, EffectiveDate, FoodSubcategoryID)

        Return GetNTEUPCs(UPCs, PeerGroupID, EffectiveDate).ToList
    End Function

    Public Function AddUPCs(UPCs As List(Of PriceSurveyUpc)) As Integer
        ' add only new items; skip duplicates
        Dim Counter As Integer = 0
        ' New lines go into a copy of Items, and the copy is assigned back only when something was
        ' added. This replaces the list reference, so a notification is raised, while a call that
        ' adds nothing leaves Items untouched.
        Dim Collection As New List(Of PriceSurveyItemVM)
        Collection.AddRange(Me.Items)
        For Each NewItem In UPCs
            ' The check runs against the growing copy, so repeats inside the input are also
            ' skipped. For example, with existing UpcIDs 5 and 7 and input 7, 9, 9, only one line
            ' for 9 is added and the result is 1.
            Dim OldItem As PriceSurveyItemVM = (From m In Collection Where m.UpcID.GetValueOrDefault(-1) = NewItem.UpcID).FirstOrDefault
            If OldItem Is Nothing Then
                ' Each added line takes this survey's ID, which is 0 for a survey not yet saved.
                NewItem.PriceSurveyID = ID
                Collection.Add(NewItem)
                Counter += 1
            End If
        Next
        If Counter > 0 Then
            Me.Items = Collection
        End If
        Return Counter
    End Function

    Public Function Print() As Byte()
        Return Print(Me, Nothing)
    End Function

    Public Shared Function Print(PriceSurveyVM As PriceSurveyVM, PrintOption As Integer?) As Byte()
        ' Every item's IncludeLookupData is set before converting and printing, as in
        ' SubmitPriceSurvey.
        PriceSurveyVM.IncludeLookupData = True
        Dim PriceSurvey As PriceSurvey = PriceSurveyVM
        Dim Vendor As Vendor = Vendor.GetVendor(PriceSurvey.VendorID)
        Dim Report As String = PriceSurvey.PriceSurveyStatusDisplay
        Return Worksheets.PrintPriceSurvey(PriceSurvey, Vendor, PrintOption)
    End Function

    Public Function GetCascadeVendors() As List(Of VendorSearchResult)
        ' A missing VendorID is passed as -1.
        Return GetCascadeVendors(Me.VendorID.GetValueOrDefault(-1))
    End Function

    Public Shared Function GetCascadeVendors(VendorID As Integer) As List(Of VendorSearchResult)
        ' look up the current vendor's parent; if missing, return an empty list
        Dim Vendor As Vendor = Vendor.GetVendor(VendorID)
        ' Vendors sharing this vendor's parent are the candidates; a vendor without a parent gets
        ' an empty list.
        If Vendor.VendorParentID.IsNotEmpty Then
            Dim SearchCriteria As New VendorSearchFilter With {
                .StartRow = 1,
                .RecordsPerPage = 1000000,
                .VendorParentID = Vendor.VendorParentID
            }
            ' The assignment is read for this vendor itself. When one exists, the siblings are
            ' limited to the same peer group; otherwise siblings from any peer group are returned.
            Dim ParentPeerGroupAssignment As PeerGroupAssignment = Vendor.GetCurrentPeerGroupAssignment(VendorID)
            If ParentPeerGroupAssignment IsNot Nothing Then
                SearchCriteria.PeerGroupIDs = New List(Of Integer) From {ParentPeerGroupAssignment.PeerGroupID}
            End If
            Dim Vendors As List(Of VendorSearchResult) = DataServicesFactory.GetVendorDataservice.VendorSearch(SearchCriteria)
            ' The vendor itself is removed, so only other vendors are offered for cascading.
            Return (From m In Vendors Where m.ID <> VendorID).ToList
        Else
            Return New List(Of VendorSearchResult)
        End If
    End Function

    Public Shared Function ValidateEffectiveDateUnique(PriceSurveyID As Integer, EffectiveDate As Date?, VendorID As Integer, VendorIDs As List(Of Integer)) As Boolean
        Dim Collection As New List(Of Integer)
        Collection.Add(VendorID)
        ' The cascade IDs are merged into a list that starts with the survey's own vendor, so the
        ' date is checked for all of them in one service call. The current survey ID is passed
        ' along with them.
        Collection.MergeRange(VendorIDs)
        Dim IsValid As Boolean = DataServicesFactory.GetVendorDataservice.ValidatePriceSurveyEffectiveDateUnique(Collection.ToList, PriceSurveyID, EffectiveDate)
        Return IsValid
    End Function

    Public Function IsActive() As Boolean
        ' Active means saved (ID above 0), with status ID 2, and today falling inside the
        ' effective-to-expiration window, both ends included. A missing effective date counts as
        ' already started, and a missing expiration as never ending. For example, a saved status-2
        ' survey effective yesterday with no expiration is active, and one effective tomorrow is
        ' not.
        Return (ID > 0) AndAlso (ctPriceSurveyStatusID.GetValueOrDefault = 2) AndAlso (If(EffectiveDate, Date.MinValue) <= TormevoDate.Today) AndAlso (TormevoDate.Today <= If(ExpirationDate, Date.MaxValue))
    End Function
#End Region

End Class
