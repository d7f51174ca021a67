' Models a compliance buy made at a vendor and keeps its links to the vendor, its detail rows and
' its scanned documents consistent in both directions. Assigning a parent on a child, or adding a
' child to a parent collection, runs a fixup method on the other side; reference checks end the
' round trip after one pass. Lookup objects are resolved lazily from configured lists by their
' stored IDs. Shared methods build ComplianceBuySearchFilter objects and pass them to the vendor,
' food, security and common data services. Violation methods stamp each violation with this buy as
' its triggering event and clear a cached list of unassessed violations.
Option Explicit On
Option Strict On

Imports Tormevo.Framework.Model.Validation

''' <summary>
''' Serializable model whose lookup, collection and navigation properties load lazily and keep
''' back-references to it in sync.
''' </summary>
<DataContract()>
Public Class ComplianceBuy : Inherits ModelBase : Implements IViolationTriggeringEvent
  <DataMember()>
  Public Property OpenedDate As Date?
  <DataMember()>
  Public Property CompletedDate As Date?
  <DataMember()>
  Public Property PurchaseDate As Date?
  <DataMember()>
  Public Property CompletedByAppUserID As Integer?
  <DataMember()>
  Public Property lkComplianceBuyStatusID As Integer?
  <DataMember()>
  Public Property CompletedByOutsideAgency As Boolean?
  <DataMember()>
  Public Property lkComplianceBuyAssessmentID As Integer?
  <DataMember()>
  Public Property VendorID As Integer
  <DataMember()>
  Public Property CommentThreadID As Integer?

  Private _ComplianceBuyAssessment As Lookup.ComplianceBuyAssessment
  Public Property ComplianceBuyAssessment() As Lookup.ComplianceBuyAssessment
    Get
      ' An ID of Nothing or 0 means no assessment, and the getter returns Nothing. Once an object
      ' is cached, changing lkComplianceBuyAssessmentID directly does not refresh it; only the
      ' setter updates both together.
      If _ComplianceBuyAssessment Is Nothing AndAlso (lkComplianceBuyAssessmentID.GetValueOrDefault() <> 0) Then
        ' Single throws unless exactly one configured assessment has this ID.
        _ComplianceBuyAssessment = (From _Item In Configuration.Current.ComplianceBuyAssessments _
                             Where _Item.ID = lkComplianceBuyAssessmentID).Single
      End If

      Return _ComplianceBuyAssessment
    End Get
    Set(value As Lookup.ComplianceBuyAssessment)
      _ComplianceBuyAssessment = value
      ' The setter reads value.ID, so it needs a non-null value; the ID is copied so it stays in
      ' step with the cached object.
      lkComplianceBuyAssessmentID = value.ID
    End Set
  End Property


  Private _ComplianceBuyStatus As Lookup.ComplianceBuyStatus
  Public Property ComplianceBuyStatus() As Lookup.ComplianceBuyStatus
    Get
      ' Same lazy rule as the assessment: a missing or zero status ID yields Nothing, and the
      ' first resolved object stays cached.
      If _ComplianceBuyStatus Is Nothing AndAlso (lkComplianceBuyStatusID.GetValueOrDefault() <> 0) Then
        ' Single throws if the configured statuses have no match or more than one for the ID.
        _ComplianceBuyStatus = (From _Item In Configuration.Current.ComplianceBuyStatuses _
                             Where _Item.ID = lkComplianceBuyStatusID).Single
      End If

      Return _ComplianceBuyStatus
    End Get
    Set(value As Lookup.ComplianceBuyStatus)
      _ComplianceBuyStatus = value
      ' Needs a non-null value, because its ID is copied into lkComplianceBuyStatusID.
      lkComplianceBuyStatusID = value.ID
    End Set
  End Property

  <DataMember()>
  Public Property ScannedDocuments As IList(Of ComplianceBuyToScannedDocument)
    Get
      ' Created on first read, so callers never get Nothing; RemoveScannedDocument depends on this
      ' before it touches the field.
      If m_ScannedDocuments Is Nothing Then
        m_ScannedDocuments = New List(Of ComplianceBuyToScannedDocument)
      End If
      Return m_ScannedDocuments
    End Get
    Private Set(value As IList(Of ComplianceBuyToScannedDocument))
      ' ToList copies the incoming items into a new plain List. Later changes to the source
      ' collection are not seen here, and even a FixupCollection passed in is stored as a List.
      m_ScannedDocuments = value.ToList()
    End Set
  End Property
  Private m_ScannedDocuments As List(Of ComplianceBuyToScannedDocument)

  <DataMember()>
  Public Overridable Property ComplianceBuyDetails As ICollection(Of ComplianceBuyDetail)
    Get
      ' A newly created collection is wired to FixupComplianceBuyDetails, so adding a detail sets
      ' that detail's ComplianceBuy to this buy.
      If Me._ComplianceBuyDetails Is Nothing Then
        Dim newCollection = New FixupCollection(Of ComplianceBuyDetail)()
        AddHandler newCollection.CollectionChanged, AddressOf FixupComplianceBuyDetails
        Me._ComplianceBuyDetails = newCollection
      End If
      Return Me._ComplianceBuyDetails
    End Get
    Set
      ' Assigning the same instance again is skipped, so the handler is not subscribed twice.
      If Not (Object.ReferenceEquals(Me._ComplianceBuyDetails, Value)) Then
        Dim previousCollection = TryCast(Me._ComplianceBuyDetails, FixupCollection(Of ComplianceBuyDetail))
        If previousCollection IsNot Nothing Then
          ' Unhooking the old collection stops later edits to it from rewriting back-references to
          ' this buy.
          RemoveHandler previousCollection.CollectionChanged, AddressOf FixupComplianceBuyDetails
        End If
        Me._ComplianceBuyDetails = Value
        ' Only a FixupCollection raises CollectionChanged here. Any other ICollection is stored
        ' without a handler, and adding to it does not set the details' back-references.
        Dim newCollection = TryCast(Value, FixupCollection(Of ComplianceBuyDetail))
        If newCollection IsNot Nothing Then
          AddHandler newCollection.CollectionChanged, AddressOf Me.FixupComplianceBuyDetails
        End If
      End If
    End Set
  End Property
  Private _ComplianceBuyDetails As ICollection(Of ComplianceBuyDetail)

  <DataMember()>
  Public Overridable Property ComplianceBuyEBTRedemptionTransactions As List(Of ComplianceBuyEBTRedemptionTransaction)
    Get
      ' Recreated empty on first read, which makes setting it to Nothing, as ClearModelFields
      ' does, act as a reset.
      If m_ComplianceBuyEBTRedemptionTransactions Is Nothing Then
        m_ComplianceBuyEBTRedemptionTransactions = New List(Of ComplianceBuyEBTRedemptionTransaction)
      End If
      Return m_ComplianceBuyEBTRedemptionTransactions
    End Get
    Set
      m_ComplianceBuyEBTRedemptionTransactions = Value
    End Set
  End Property
  Private m_ComplianceBuyEBTRedemptionTransactions As List(Of ComplianceBuyEBTRedemptionTransaction)

  Public Overridable Property Vendor As Vendor
    Get
      Return _Vendor
    End Get
    Set
      ' The reference check keeps the vendor fixup from running when the same vendor is assigned
      ' again. It also ends the loop when the vendor's collection sets this property back.
      If Not (Object.ReferenceEquals(_Vendor, Value)) Then
        Dim previousValue = _Vendor
        _Vendor = Value
        FixupVendor(previousValue)
      End If
    End Set
  End Property
  Private _Vendor As Vendor

  Public Overridable Property VendorViolations As ICollection(Of VendorViolation)
    Get
      If _VendorViolations Is Nothing Then
        ' No CollectionChanged handler is attached, so violations added here get no back-reference
        ' from this class.
        _VendorViolations = New FixupCollection(Of VendorViolation)
      End If
      Return _VendorViolations
    End Get
    Set
      _VendorViolations = Value
    End Set
  End Property
  Private _VendorViolations As ICollection(Of VendorViolation)

  ''' <summary>
  ''' Cache behind UnassessedVendorViolations; Nothing means the next read queries again.
  ''' </summary>
  Private m_UnassessedVendorViolations As List(Of VendorViolation)

  ''' <summary>
  ''' Moves this buy from the old vendor's ComplianceBuys to the new one's and copies the new
  ''' vendor's ID into VendorID. Setting Vendor to Nothing removes it from the old list but leaves
  ''' VendorID unchanged.
  ''' </summary>
  Private Sub FixupVendor(ByVal previousValue As Vendor)

    If previousValue IsNot Nothing AndAlso previousValue.ComplianceBuys.Contains(Me) Then
      previousValue.ComplianceBuys.Remove(Me)
    End If
    If Me.Vendor IsNot Nothing Then
      ' The Contains check keeps the buy from being listed twice when both sides are linked in
      ' turn.
      If Not Me.Vendor.ComplianceBuys.Contains(Me) Then
        Me.Vendor.ComplianceBuys.Add(Me)
      End If

      If Not Object.Equals(VendorID, Me.Vendor.ID) Then
        VendorID = Me.Vendor.ID
      End If
    End If

  End Sub

  ''' <summary>
  ''' Handler for ComplianceBuyDetails changes. Added details point back to this buy. A removed
  ''' detail is cleared only if it still points here, because a detail moved to another buy already
  ''' points at its new parent by the time it is removed from this one.
  ''' </summary>
  Private Sub FixupComplianceBuyDetails(ByVal sender As Object, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)

    If e.NewItems IsNot Nothing Then
      For Each item As ComplianceBuyDetail In e.NewItems
        ' Runs the detail's ComplianceBuy setter. Its FixupComplianceBuy sees the detail is
        ' already in this collection, so it does not add it again. Example: detail.ComplianceBuy =
        ' buy adds the detail to buy.ComplianceBuyDetails, this handler sets detail.ComplianceBuy
        ' = buy again, and the reference check stops there.
        item.ComplianceBuy = Me
      Next
    End If
    If e.OldItems IsNot Nothing Then
      For Each item As ComplianceBuyDetail In e.OldItems
        If Object.ReferenceEquals(item.ComplianceBuy, Me) Then
          item.ComplianceBuy = Nothing
        End If
      Next
    End If

  End Sub

  ''' <summary>
  ''' Runs the base clearing first, then replaces every child collection with an empty one. Vendor
  ''' and the cached lookup objects are not touched.
  ''' </summary>
  Public Overrides Sub ClearModelFields(Optional TreatAsNew As Boolean = True)
    MyBase.ClearModelFields(TreatAsNew)
    ' The private setter copies this into a plain List, so ScannedDocuments stays a List after
    ' clearing.
    Me.ScannedDocuments = New FixupCollection(Of ComplianceBuyToScannedDocument)
    ' Goes through the property setter, which moves the fixup handler from the old collection to
    ' the new empty one.
    Me.ComplianceBuyDetails = New FixupCollection(Of ComplianceBuyDetail)
    Me.ComplianceBuyEBTRedemptionTransactions = Nothing
    Me.VendorViolations = New FixupCollection(Of VendorViolation)
  End Sub

  Public Overridable Sub AddScannedDocument(scannedDoc As ComplianceBuyToScannedDocument)
    ' Sets both the reference and the foreign key. The ID is copied at call time, so an ID that
    ' InsertOrUpdateComplianceBuy assigns later does not reach documents added before it.
    scannedDoc.ComplianceBuy = Me
    scannedDoc.ComplianceBuyID = Me.ID
    ScannedDocuments.Add(scannedDoc)
  End Sub

  Public Sub RemoveScannedDocument(ByVal scannedDoc As ComplianceBuyToScannedDocument)
    ' Reading ScannedDocuments first guarantees m_ScannedDocuments exists before it is used
    ' directly on the next line.
    If (scannedDoc IsNot Nothing) AndAlso ScannedDocuments.Contains(scannedDoc) Then
      m_ScannedDocuments.Remove(scannedDoc)
    End If
  End Sub

#Region "Service Calls"
  Public Shared Function GetMockParticipantsByID(ByVal IDs As List(Of Integer)) As List(Of MockParticipant)

    Dim Filter = New ComplianceBuySearchFilter
    ' Restricts the search only by participant IDs; no vendor or date limits are set.
    Filter.MockParticipantIDs = IDs
    Return DataServicesFactory.GetVendorDataservice().GetMockParticipants(Filter)

  End Function

  Public Shared Function InsertOrUpdateComplianceBuy(ByVal InvestigationID As Integer?, ByVal complianceBuy As ComplianceBuy) As Tuple(Of Integer?, Boolean, Boolean)

    Dim ReturnData = DataServicesFactory.GetVendorDataservice().InsertOrUpdateComplianceBuy(InvestigationID, complianceBuy)
    ' Item1 carries the ID the service returns. When it has no value, the object keeps its
    ' existing ID. The tuple, with its two flags, goes back to the caller unchanged.
    complianceBuy.ID = ReturnData.Item1.GetValueOrDefault(complianceBuy.ID)

    Return ReturnData

  End Function

  Public Shared Function GetPersonByID(ByVal UserID As Integer) As AppUser

    Return DataServicesFactory.GetSecurityDataservice().GetUser(UserID)

  End Function

  Public Shared Function GetVendorOpenedComplianceBuy(ByVal vendorID As Integer) As ComplianceBuy

    Return DataServicesFactory.GetVendorDataservice().GetVendorOpenedComplianceBuy(vendorID)

  End Function

  Public Shared Function GetComplianceBuy(ByVal ComplianceBuyID As Integer) As ComplianceBuy

    Return DataServicesFactory.GetVendorDataservice().GetComplianceBuy(ComplianceBuyID)

  End Function

  Public Shared Function GetComplianceBuyScannedDocuments(ByVal ComplianceBuyID As Integer) As ComplianceBuy

    ' Loads the full buy, then removes everything except its scanned documents before returning
    ' it.
    Dim CB = DataServicesFactory.GetVendorDataservice().GetComplianceBuy(ComplianceBuyID)

    ' The snapshot has to be taken before ClearModelFields, because clearing replaces
    ' ScannedDocuments with an empty list.
    Dim ScannedDocuments = CB.ScannedDocuments.ToList()
    CB.ClearModelFields(False)
    ' Restores the snapshot through the private setter, which copies it into the cleared object.
    CB.ScannedDocuments = ScannedDocuments

    Return CB

  End Function

  Public Function GetComments() As List(Of Comment)

    Dim CommService As ICommonDataService = DataServicesFactory.GetCommonDataservice()
    ' CommentThreadID.Value throws if the buy has no comment thread, so callers need a thread ID
    ' set first.
    Dim returnList As List(Of Comment) = CommService.GetComments(CommentThreadID.Value)

    Return returnList

  End Function

  Public Shared Sub SaveScannedFileInformation(ByVal ScannedDocument As ComplianceBuyToScannedDocument)

    DataServicesFactory.GetVendorDataservice().SaveComplianceBuyScannedFileInformation(ScannedDocument)

  End Sub

  Public Shared Function GenerateFoodInstrumentForComplianceBuy(ByVal foodInstruments As List(Of FoodInstrument), ByVal IsEBTEnabled As Boolean) As String

    ' Convenience overload that always uses server ID 1.
    Return GenerateFoodInstrumentForComplianceBuy(1, foodInstruments, IsEBTEnabled)

  End Function

  Public Shared Function GenerateFoodInstrumentForComplianceBuy(ByVal ServerID As Integer, ByVal foodInstruments As List(Of FoodInstrument), ByVal IsEBTEnabled As Boolean) As String

    Dim FDC As IFoodDataService = DataServicesFactory.GetFoodDataService()
    Return FDC.GenerateFoodInstrumentForComplianceBuyByServerID(ServerID, foodInstruments, IsEBTEnabled)

  End Function

  Public Shared Function GetAvailableMockParticipants(ByVal VendorID As Integer?, Optional IncludeFIData As Boolean = False, Optional IncludeEBTData As Boolean = False, Optional RedeemedStartDate As Date? = Nothing, Optional RedeemedEndDate As Date? = Nothing) As List(Of MockParticipant)

    Dim Filter = New ComplianceBuySearchFilter
    ' With no VendorID, VendorIDs stays unset on the filter instead of being an empty list.
    If VendorID.HasValue Then
      Filter.VendorIDs = New List(Of Integer)
      Filter.VendorIDs.Add(VendorID.Value)
    End If
    Filter.IncludeFoodInstruments = IncludeFIData
    Filter.IncludeEBTRedemptionTransactions = IncludeEBTData
    ' Asks for redeemed items and drops those already assigned to a compliance buy. IncludeFIData
    ' and IncludeEBTData choose which item kinds the service returns with each participant.
    Filter.IncludeRedeemed = True
    Filter.ExcludeItemsAssignedToComplianceBuys = True
    Filter.RedeemedStartDate = RedeemedStartDate
    Filter.RedeemedEndDate = RedeemedEndDate

    Return DataServicesFactory.GetVendorDataservice().GetMockParticipants(Filter)

  End Function

  ''' <summary>
  ''' Lists food instruments that can still be added as details, optionally narrowed to one vendor
  ''' and one mock participant. EBT transactions are switched off in the filter.
  ''' </summary>
  Public Shared Function GetAvailableFoodInstruments(ByVal VendorID As Integer?, ByVal MockParticipantID As Integer?, ByVal RedeemedStartDate As Date?, ByVal RedeemedEndDate As Date?) As List(Of ComplianceBuyDetail)

    Dim Filter = New ComplianceBuySearchFilter
    If VendorID.HasValue Then
      Filter.VendorIDs = New List(Of Integer)
      Filter.VendorIDs.Add(VendorID.Value)
    End If
    If MockParticipantID.HasValue Then
      Filter.MockParticipantIDs = New List(Of Integer)
      Filter.MockParticipantIDs.Add(MockParticipantID.Value)
    End If
    Filter.RedeemedStartDate = RedeemedStartDate
    Filter.RedeemedEndDate = RedeemedEndDate
    Filter.IncludeFoodInstruments = True
    Filter.IncludeEBTRedemptionTransactions = False
    Filter.IncludeRedeemed = True
    Filter.ExcludeItemsAssignedToComplianceBuys = True

    Return DataServicesFactory.GetVendorDataservice().GetAvailableComplianceBuyFoodInstruments(Filter)

  End Function

  ''' <summary>
  ''' Mirror of GetAvailableFoodInstruments with the two item kinds swapped, so only EBT redemption
  ''' transactions are requested.
  ''' </summary>
  Public Shared Function GetAvailableEBTRedemptionTransactions(ByVal VendorID As Integer?, ByVal MockParticipantID As Integer?, ByVal RedeemedStartDate As Date?, ByVal RedeemedEndDate As Date?) As List(Of ComplianceBuyEBTRedemptionTransaction)

    Dim Filter = New ComplianceBuySearchFilter
    If VendorID.HasValue Then
      Filter.VendorIDs = New List(Of Integer)
      Filter.VendorIDs.Add(VendorID.Value)
    End If
    If MockParticipantID.HasValue Then
      Filter.MockParticipantIDs = New List(Of Integer)
      Filter.MockParticipantIDs.Add(MockParticipantID.Value)
    End If
    Filter.RedeemedStartDate = RedeemedStartDate
    Filter.RedeemedEndDate = RedeemedEndDate
    Filter.IncludeFoodInstruments = False
    Filter.IncludeEBTRedemptionTransactions = True
    Filter.IncludeRedeemed = True
    Filter.ExcludeItemsAssignedToComplianceBuys = True

    Return DataServicesFactory.GetVendorDataservice().GetAvailableComplianceBuyEBTRedemptionTransactions(Filter)

  End Function

  ''' <summary>
  ''' This and the five searches below set the same four Include flags so that exactly one kind is
  ''' on: food instruments, EBT transactions or EBT transaction details. Exactly one of
  ''' IncludeRedeemed and IncludeNotRedeemed is true. All six send the filter to
  ''' SearchForComplianceBuySearchItems.
  ''' </summary>
  Public Shared Function SearchForRedeemedFoodInstruments(ByVal VendorID As Integer?, ByVal RedeemedStartDate As Date?, ByVal RedeemedEndDate As Date?) As List(Of ComplianceBuySearchResult)

    Dim Filter = New ComplianceBuySearchFilter
    If VendorID.HasValue Then
      Filter.VendorIDs = New List(Of Integer)
      Filter.VendorIDs.Add(VendorID.Value)
    End If
    Filter.RedeemedStartDate = RedeemedStartDate
    Filter.RedeemedEndDate = RedeemedEndDate
    Filter.IncludeFoodInstruments = True
    Filter.IncludeFoodInstrumentDetails = False
    Filter.IncludeEBTRedemptionTransactions = False
    Filter.IncludeEBTRedemptionTransactionDetails = False
    Filter.IncludeRedeemed = True
    ' Redeemed only: the not-redeemed flag is explicitly false.
    Filter.IncludeNotRedeemed = False

    Return DataServicesFactory.GetVendorDataservice().SearchForComplianceBuySearchItems(Filter)

  End Function

  Public Shared Function SearchForNonRedeemedFoodInstruments(ByVal VendorID As Integer?, ByVal RedeemedStartDate As Date?, ByVal RedeemedEndDate As Date?) As List(Of ComplianceBuySearchResult)

    Dim Filter = New ComplianceBuySearchFilter
    If VendorID.HasValue Then
      Filter.VendorIDs = New List(Of Integer)
      Filter.VendorIDs.Add(VendorID.Value)
    End If
    Filter.RedeemedStartDate = RedeemedStartDate
    Filter.RedeemedEndDate = RedeemedEndDate
    Filter.IncludeFoodInstruments = True
    Filter.IncludeFoodInstrumentDetails = False
    Filter.IncludeEBTRedemptionTransactions = False
    Filter.IncludeEBTRedemptionTransactionDetails = False
    Filter.IncludeRedeemed = False
    ' Inverse of the redeemed search: not-redeemed only, for the same vendor and date range.
    Filter.IncludeNotRedeemed = True

    Return DataServicesFactory.GetVendorDataservice().SearchForComplianceBuySearchItems(Filter)

  End Function

  Public Shared Function SearchForRedeemedEBTTransactions(ByVal VendorID As Integer?, ByVal RedeemedStartDate As Date?, ByVal RedeemedEndDate As Date?) As List(Of ComplianceBuySearchResult)

    Dim Filter = New ComplianceBuySearchFilter
    If VendorID.HasValue Then
      Filter.VendorIDs = New List(Of Integer)
      Filter.VendorIDs.Add(VendorID.Value)
    End If
    Filter.RedeemedStartDate = RedeemedStartDate
    Filter.RedeemedEndDate = RedeemedEndDate
    Filter.IncludeFoodInstruments = False
    Filter.IncludeFoodInstrumentDetails = False
    ' EBT transaction headers only; the detail flag stays false.
    Filter.IncludeEBTRedemptionTransactions = True
    Filter.IncludeEBTRedemptionTransactionDetails = False
    Filter.IncludeRedeemed = True
    Filter.IncludeNotRedeemed = False

    Return DataServicesFactory.GetVendorDataservice().SearchForComplianceBuySearchItems(Filter)

  End Function

  Public Shared Function SearchForNonRedeemedEBTTransactions(ByVal VendorID As Integer?, ByVal RedeemedStartDate As Date?, ByVal RedeemedEndDate As Date?) As List(Of ComplianceBuySearchResult)

    Dim Filter = New ComplianceBuySearchFilter
    If VendorID.HasValue Then
      Filter.VendorIDs = New List(Of Integer)
      Filter.VendorIDs.Add(VendorID.Value)
    End If
    Filter.RedeemedStartDate = RedeemedStartDate
    Filter.RedeemedEndDate = RedeemedEndDate
    Filter.IncludeFoodInstruments = False
    Filter.IncludeFoodInstrumentDetails = False
    Filter.IncludeEBTRedemptionTransactions = True
    Filter.IncludeEBTRedemptionTransactionDetails = False
    Filter.IncludeRedeemed = False
    ' EBT transaction headers, not-redeemed only.
    Filter.IncludeNotRedeemed = True

    Return DataServicesFactory.GetVendorDataservice().SearchForComplianceBuySearchItems(Filter)

  End Function

  Public Shared Function SearchForRedeemedEBTTransactionDetails(ByVal VendorID As Integer?, ByVal RedeemedStartDate As Date?, ByVal RedeemedEndDate As Date?) As List(Of ComplianceBuySearchResult)

    Dim Filter = New ComplianceBuySearchFilter
    If VendorID.HasValue Then
      Filter.VendorIDs = New List(Of Integer)
      Filter.VendorIDs.Add(VendorID.Value)
    End If
    Filter.RedeemedStartDate = RedeemedStartDate
    Filter.RedeemedEndDate = RedeemedEndDate
    Filter.IncludeFoodInstruments = False
    Filter.IncludeFoodInstrumentDetails = False
    Filter.IncludeEBTRedemptionTransactions = False
    ' Asks for EBT transaction detail rows instead of transaction headers.
    Filter.IncludeEBTRedemptionTransactionDetails = True
    Filter.IncludeRedeemed = True
    Filter.IncludeNotRedeemed = False

    Return DataServicesFactory.GetVendorDataservice().SearchForComplianceBuySearchItems(Filter)

  End Function

  Public Shared Function SearchForNonRedeemedEBTTransactionDetails(ByVal VendorID As Integer?, ByVal RedeemedStartDate As Date?, ByVal RedeemedEndDate As Date?) As List(Of ComplianceBuySearchResult)

    Dim Filter = New ComplianceBuySearchFilter
    If VendorID.HasValue Then
      Filter.VendorIDs = New List(Of Integer)
      Filter.VendorIDs.Add(VendorID.Value)
    End If
    Filter.RedeemedStartDate = RedeemedStartDate
    Filter.RedeemedEndDate = RedeemedEndDate
    Filter.IncludeFoodInstruments = False
    Filter.IncludeFoodInstrumentDetails = False
    Filter.IncludeEBTRedemptionTransactions = False
    Filter.IncludeEBTRedemptionTransactionDetails = True
    Filter.IncludeRedeemed = False
    ' EBT transaction detail rows, not-redeemed only.
    Filter.IncludeNotRedeemed = True

    Return DataServicesFactory.GetVendorDataservice().SearchForComplianceBuySearchItems(Filter)

  End Function
#End Region

  ''' <summary>
  ''' Clears the child collections with TreatAsNew set to False, then saves the buy with no
  ''' investigation ID. The service therefore gets the buy's own fields with empty child
  ''' collections.
  ''' </summary>
  Public Sub Close() Implements IViolationTriggeringEvent.Close
    ClearModelFields(False)
    InsertOrUpdateComplianceBuy(Nothing, Me)
  End Sub

#Region "Violations Assessments"

  ''' <summary>
  ''' Stamps each violation with a new TriggeringEvent for this buy and saves it. Then clears the
  ''' unassessed cache so the next UnassessedVendorViolations read queries again.
  ''' </summary>
  Public Sub SaveViolations(VendorViolations As List(Of VendorViolation))

    For Each VendorViolation As VendorViolation In VendorViolations
      VendorViolation.TriggeringEvent = New TriggeringEvent()
      VendorViolation.TriggeringEvent.TriggeringEventTypeId = TriggeringEvent.TriggeringEventType.ComplianceBuy
      ' Uses this buy's current ID, so the buy should already be saved before its violations are.
      VendorViolation.TriggeringEvent.TriggeringEventId = Me.ID
      ' Save's result replaces only the loop variable. The list the caller passed in still holds
      ' the original objects.
      VendorViolation = VendorViolation.Save()
    Next
    m_UnassessedVendorViolations = Nothing
  End Sub

  Public Function GetAssessedVendorViolations() As List(Of VendorViolation)
    Return VendorViolation.GetAssessedVendorViolationsForComplianceBuy(Me.ID)
  End Function

  Public Function GetUnassessedVendorViolations() As List(Of VendorViolation)
    Return VendorViolation.GetUnassessedVendorViolationsForComplianceBuy(Me.ID)
  End Function

  Public Sub DeleteUnassessedVendorViolations(VendorViolations As List(Of VendorViolation))
    ' Deletion is keyed only by this buy's ID, and the cache is then cleared so the next read
    ' reflects it.
    VendorViolation.DeleteUnassessedVendorViolationsForComplianceBuy(Me.ID)
    m_UnassessedVendorViolations = Nothing
  End Sub

#End Region

  ''' <summary>
  ''' Exposes the same ID and type that SaveViolations writes into each violation's TriggeringEvent.
  ''' </summary>
  Public ReadOnly Property TriggeringEventId As Integer
    Get
      Return ID
    End Get
  End Property

  Public ReadOnly Property TriggeringEventTypeId As TriggeringEvent.TriggeringEventType
    Get
      Return TriggeringEvent.TriggeringEventType.ComplianceBuy
    End Get
  End Property

  ''' <summary>
  ''' Queried once and then cached; only SaveViolations and DeleteUnassessedVendorViolations clear the cache.
  ''' GetUnassessedVendorViolations queries every time and leaves this cache alone.
  ''' </summary>
  Public ReadOnly Property UnassessedVendorViolations As List(Of VendorViolation)
    Get
      If m_UnassessedVendorViolations Is Nothing Then
        m_UnassessedVendorViolations = VendorViolation.GetUnassessedVendorViolationsForComplianceBuy(Me.ID)
      End If
      Return m_UnassessedVendorViolations
    End Get
  End Property

End Class

''' <summary>
''' Detail row linking a compliance buy to one food instrument. Its ComplianceBuy setter keeps the
''' parent's ComplianceBuyDetails collection in step.
''' </summary>
<DataContract()>
Public Class ComplianceBuyDetail : Inherits ModelBase

  <DataMember()>
  Public Property ComplianceBuyID As Integer
  <DataMember()>
  Public Property FoodInstrumentID As Integer
  <DataMember()>
  Public Property ReceiptTotalAmount As Decimal?

  Public Overridable Property ComplianceBuy As ComplianceBuy
    Get
      Return Me._ComplianceBuy
    End Get
    Set
      ' The reference check stops the loop with the parent's CollectionChanged handler, which
      ' assigns this property again.
      If Not (Object.ReferenceEquals(Me._ComplianceBuy, Value)) Then
        Dim previousValue = Me._ComplianceBuy
        Me._ComplianceBuy = Value
        Me.FixupComplianceBuy(previousValue)
      End If
    End Set
  End Property
  Private _ComplianceBuy As ComplianceBuy

  <DataMember()>
  Public Overridable Property FoodInstrument As FoodInstrument
    Get
      Return _FoodInstrument
    End Get
    Set(value As FoodInstrument)
      ' Stores only the reference; FoodInstrumentID is not updated from it.
      If Not ReferenceEquals(_FoodInstrument, value) Then
        Dim Previous = _FoodInstrument
        _FoodInstrument = value
      End If
    End Set
  End Property
  Private _FoodInstrument As FoodInstrument

  <DataMember()>
  Public Overridable Property ComplianceBuyFoodInstrumentDetails As List(Of ComplianceBuyFoodInstrumentDetail)
    Get
      ' Created empty on first read, so assigning Nothing resets it.
      If m_ComplianceBuyFoodInstrumentDetails Is Nothing Then
        m_ComplianceBuyFoodInstrumentDetails = New List(Of ComplianceBuyFoodInstrumentDetail)
      End If
      Return m_ComplianceBuyFoodInstrumentDetails
    End Get
    Set
      m_ComplianceBuyFoodInstrumentDetails = Value
    End Set
  End Property
  Private m_ComplianceBuyFoodInstrumentDetails As List(Of ComplianceBuyFoodInstrumentDetail)

  ''' <summary>
  ''' Removes the detail from the old buy's collection, then adds it to the new buy's collection and
  ''' syncs ComplianceBuyID. The removal raises the old parent's handler, but this property already
  ''' points at the new buy, so the handler leaves it alone.
  ''' </summary>
  Private Sub FixupComplianceBuy(ByVal previousValue As ComplianceBuy)

    If previousValue IsNot Nothing AndAlso previousValue.ComplianceBuyDetails.Contains(Me) Then
      previousValue.ComplianceBuyDetails.Remove(Me)
    End If

    If Me.ComplianceBuy IsNot Nothing Then
      If Not Me.ComplianceBuy.ComplianceBuyDetails.Contains(Me) Then
        Me.ComplianceBuy.ComplianceBuyDetails.Add(Me)
      End If

      ' Example: a detail with ComplianceBuyID 0 attached to a buy whose ID is 42 ends with
      ' ComplianceBuyID 42. Detaching, by setting Nothing, leaves the last ID in place.
      If Not Object.Equals(Me.ComplianceBuyID, Me.ComplianceBuy.ID) Then
        Me.ComplianceBuyID = Me.ComplianceBuy.ID
      End If
    End If

  End Sub

  Public Overrides Sub ClearModelFields(Optional TreatAsNew As Boolean = True)
    MyBase.ClearModelFields(TreatAsNew)

    ' Going through the setter runs FixupComplianceBuy, so clearing also removes this detail from
    ' its former buy's collection.
    Me.ComplianceBuy = Nothing
    Me.FoodInstrument = Nothing
    Me.ComplianceBuyFoodInstrumentDetails = Nothing

  End Sub


End Class
