' Models a grant as serializable fields plus three child collections: allocations, award documents
' and letters of credit, which are edited in memory and saved together. The Add and Remove methods
' skip duplicate references, stamp the child's GrantID with the grant's current ID, and set a
' change flag for that collection. AddorUpdate then creates or updates the grant through the
' finance data service, writes the returned child IDs back by position, and clears the flags.
' Award documents are re-sorted newest-first by effective date whenever the list is assigned or a
' document is added. At that point each document except the oldest gets its amount change from the
' next older one. The shared functions forward queries directly to the finance data service.
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.Serialization
''' <summary>
''' The Grant class represents grant described in the grant award document.
''' </summary>
Public Class Grant : Inherits ModelBase
    Private _StateAgencyID As Integer
    <DataMember()> Public Property StateAgencyID() As Integer
        Get
            Return _StateAgencyID
        End Get
        Set(ByVal value As Integer)
            _StateAgencyID = value
        End Set
    End Property

    Private _GrantReferenceNumber As String
    <DataMember()> Public Property GrantReferenceNumber() As String
        Get
            Return _GrantReferenceNumber
        End Get
        Set(ByVal value As String)
            _GrantReferenceNumber = value
        End Set
    End Property
    Private _CFDANumber As String
    <DataMember()> Public Property CFDANumber() As String
        Get
            Return _CFDANumber
        End Get
        Set(ByVal value As String)
            _CFDANumber = value
        End Set
    End Property

    Private _GrantTitle As String
    <DataMember()> Public Property GrantTitle() As String
        Get
            Return _GrantTitle
        End Get
        Set(ByVal value As String)
            _GrantTitle = value
        End Set
    End Property

    Private _GrantStartDate As Date
    <DataMember()> Public Property GrantStartDate() As Date
        Get
            Return _GrantStartDate
        End Get
        Set(ByVal value As Date)
            _GrantStartDate = value
        End Set
    End Property

    Private _GrantEndDate As Date
    <DataMember()> Public Property GrantEndDate() As Date
        Get
            Return _GrantEndDate
        End Get
        Set(ByVal value As Date)
            _GrantEndDate = value
        End Set
    End Property

    Private _AccountID As String
    <DataMember()> Public Property AccountID() As String
        Get
            Return _AccountID
        End Get
        Set(ByVal value As String)
            _AccountID = value
        End Set
    End Property


    Private _CommentThreadID As Integer
    <DataMember()> Public Property CommentThreadID() As Integer
        Get
            Return _CommentThreadID
        End Get
        Set(ByVal value As Integer)
            _CommentThreadID = value
        End Set
    End Property

    Private _GrantStatusID As Integer
    <DataMember()> Public Property GrantStatusID() As Integer
        Get
            Return _GrantStatusID
        End Get
        Set(ByVal value As Integer)
            _GrantStatusID = value
        End Set
    End Property

    Private _GrantTypeID As Integer
    <DataMember()> Public Property GrantTypeID() As Integer
        Get
            Return _GrantTypeID
        End Get
        Set(ByVal value As Integer)
            _GrantTypeID = value
        End Set
    End Property

    Private _IsDeleted As Boolean
    <DataMember()> Public Property IsDeleted() As Boolean
        Get
            Return _IsDeleted
        End Get
        Set(ByVal value As Boolean)
            _IsDeleted = value
        End Set
    End Property

    ''' <summary>
    ''' Nullable so a grant can exist without a liquidation date; readers must check HasValue before
    ''' using the date.
    ''' </summary>
    Private _LiquidationDate As Nullable(Of Date)
    <DataMember> Public Property LiquidationDate() As Nullable(Of Date)
        Get
            Return _LiquidationDate
        End Get
        Set(ByVal value As Nullable(Of Date))
            _LiquidationDate = value
        End Set
    End Property

    ''' <summary>
    ''' Set by AddGrantAllocation and RemoveGrantAllocation and cleared by AddorUpdate; as a
    ''' DataMember it travels with the serialized grant.
    ''' </summary>
    Private _HasGrantAllocationChanges As Boolean
    <DataMember> Public Property HasGrantAllocationChanges() As Boolean
        Get
            Return _HasGrantAllocationChanges
        End Get
        Set(ByVal value As Boolean)
            Me._HasGrantAllocationChanges = value
        End Set
    End Property

    Private _HasGADChanges As Boolean
    <DataMember> Public Property HasGADChanges() As Boolean
        Get
            Return _HasGADChanges
        End Get
        Set(value As Boolean)
            Me._HasGADChanges = value
        End Set
    End Property
    Private _HasLOCChanges As Boolean
    <DataMember()> Public Property HasLOCChanges() As Boolean
        Get
            Return _HasLOCChanges
        End Get
        Set(value As Boolean)
            Me._HasLOCChanges = value
        End Set
    End Property

    ''' <summary>
    ''' Not a DataMember, so only GrantTypeID is serialized; the lookup object is filled lazily from
    ''' configuration on first read.
    ''' </summary>
    Private m_GrantType As Lookup.GrantType
    Public Property GrantType() As Lookup.GrantType
        Get
            ' The lookup runs only when nothing is cached and GrantTypeID is non-zero, so an ID of
            ' 0 yields Nothing. Because the cache is refilled only when empty, a later change to
            ' GrantTypeID alone leaves the previously cached type in place. SingleOrDefault throws
            ' if configuration holds two types with the same ID.
            If m_GrantType Is Nothing AndAlso Not GrantTypeID = 0 Then
                m_GrantType = Configuration.Current.GrantTypes.Where(Function(_Item) _Item.ID = GrantTypeID).SingleOrDefault
            End If
            Return m_GrantType
        End Get
        Set(value As Lookup.GrantType)
            ' Assigning Nothing is ignored: the cache and GrantTypeID keep their values. A
            ' non-null value updates both together.
            If value IsNot Nothing Then
                m_GrantType = value
                GrantTypeID = value.ID
            End If
        End Set
    End Property

    ''' <summary>
    ''' Held only in memory: it carries no DataMember attribute, and nothing in this class sets it
    ''' from GrantAwardDocuments.
    ''' </summary>
    Private m_GrantAwardDocument As GrantAwardDocument
    Public Property CurrentGrantAwardDocument() As GrantAwardDocument
        Get
            Return m_GrantAwardDocument
        End Get
        Set(value As GrantAwardDocument)
            m_GrantAwardDocument = value
        End Set
    End Property

    Private m_GrantAllocations As List(Of GrantAllocation)
    <DataMember()> Public Property GrantAllocations() As List(Of GrantAllocation)
        Get
            ' The list is created lazily, so Count and Contains in the Add, Remove and AddorUpdate
            ' methods never meet a null list.
            If m_GrantAllocations Is Nothing Then m_GrantAllocations = New List(Of GrantAllocation)
            Return m_GrantAllocations
        End Get
        Set(ByVal value As List(Of GrantAllocation))
            m_GrantAllocations = value
        End Set
    End Property


    Private m_GrantAwardDocuments As List(Of GrantAwardDocument)
    <DataMember()> Public Property GrantAwardDocuments() As List(Of GrantAwardDocument)
        Get
            If m_GrantAwardDocuments Is Nothing Then m_GrantAwardDocuments = New List(Of GrantAwardDocument)
            Return m_GrantAwardDocuments
        End Get
        Set(ByVal value As List(Of GrantAwardDocument))
            ' Assigning a list immediately re-sorts it and recomputes each document's
            ' GrantAwardAmountChange, which replaces the field with a new sorted list.
            m_GrantAwardDocuments = value
            UpdateGrantAwardAmountChange()
        End Set
    End Property

    Private m_LetterOfCredits As List(Of LetterOfCredit)
    <DataMember> Public Property LetterOfCredits() As List(Of LetterOfCredit)
        Get
            If m_LetterOfCredits Is Nothing Then m_LetterOfCredits = New List(Of LetterOfCredit)
            Return m_LetterOfCredits
        End Get
        Set(ByVal value As List(Of LetterOfCredit))
            m_LetterOfCredits = value
        End Set
    End Property

    ''' <summary>
    ''' The service fills the three ID lists, and the loops below map them back by position: the
    ''' i-th ID goes to the i-th child. The service must therefore return IDs in the same order as
    ''' each collection, and at least as many, or the indexer throws. The function returns True
    ''' whenever it completes.
    ''' </summary>
    Public Function AddorUpdate() As Boolean
        Dim GrantAllocationIDs As New List(Of Integer)
        Dim GAD_IDs As New List(Of Integer)
        Dim LOC_IDs As New List(Of Integer)

        ' An ID of 0 marks a grant that is not yet stored. The create call returns the new ID,
        ' which the loops below then copy onto every child.
        If ID = 0 Then
            ID = DataServicesFactory.GetFinanceDataService.CreateGrant(Me, GrantAllocationIDs, GAD_IDs, LOC_IDs)
        Else
            DataServicesFactory.GetFinanceDataService.UpdateGrant(Me, GrantAllocationIDs, GAD_IDs, LOC_IDs)
        End If

        For i = 0 To Me.GrantAllocations.Count - 1
            Me.GrantAllocations(i).ID = GrantAllocationIDs(i)
            ' GrantID is re-stamped on every child because children added before the grant was
            ' first saved were stamped with ID 0.
            Me.GrantAllocations(i).GrantID = ID
        Next

        For i = 0 To Me.GrantAwardDocuments.Count - 1
            Me.GrantAwardDocuments(i).ID = GAD_IDs(i)
            Me.GrantAwardDocuments(i).GrantID = ID
        Next

        For i = 0 To Me.LetterOfCredits.Count - 1
            Me.LetterOfCredits(i).ID = LOC_IDs(i)
            Me.LetterOfCredits(i).GrantID = ID
        Next

        ' The flags are cleared only after the save and the ID write-back; if the service call
        ' throws, execution never reaches here and the flags stay set.
        HasGrantAllocationChanges = False
        HasGADChanges = False
        HasLOCChanges = False
        Return True
    End Function

    Public Sub AddGrantAllocation(GrantAllocation As GrantAllocation)
        ' Contains relies on the child type's Equals, so a duplicate is skipped and the flag is
        ' left untouched. GrantID is stamped with the current ID, which is 0 for an unsaved grant
        ' until AddorUpdate rewrites it.
        If Not GrantAllocations.Contains(GrantAllocation) Then
            GrantAllocation.GrantID = ID
            GrantAllocations.Add(GrantAllocation)
            HasGrantAllocationChanges = True
        End If
    End Sub

    Public Sub RemoveGrantAllocation(GrantAllocation As GrantAllocation)
        If GrantAllocations.Contains(GrantAllocation) Then
            GrantAllocations.Remove(GrantAllocation)
            HasGrantAllocationChanges = True
        End If
    End Sub

    Public Sub AddGrantAwardDocument(GAD As GrantAwardDocument)
        If Not GrantAwardDocuments.Contains(GAD) Then
            ' Adding re-sorts the list into a new instance, so the positions of existing documents
            ' can shift and a list reference taken earlier no longer belongs to the grant.
            GAD.GrantID = ID
            GrantAwardDocuments.Add(GAD)
            UpdateGrantAwardAmountChange()
            HasGADChanges = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike AddGrantAwardDocument, removal leaves the remaining GrantAwardAmountChange values as
    ''' they are. They are recomputed only on the next add or list assignment.
    ''' </summary>
    Public Sub RemoveGrantAwardDocument(GAD As GrantAwardDocument)
        If GrantAwardDocuments.Contains(GAD) Then
            GrantAwardDocuments.Remove(GAD)
            HasGADChanges = True
        End If
    End Sub

    Public Sub AddLetterOfCredit(LOC As LetterOfCredit)
        If Not LetterOfCredits.Contains(LOC) Then
            LOC.GrantID = ID
            LetterOfCredits.Add(LOC)
            HasLOCChanges = True
        End If
    End Sub

    Public Sub RemoveLetterOfCredit(LOC As LetterOfCredit)
        If LetterOfCredits.Contains(LOC) Then
            LetterOfCredits.Remove(LOC)
            HasLOCChanges = True
        End If
    End Sub

    ''' <summary>
    ''' Works on the backing field, which bypasses the getter's lazy creation. With zero or one
    ''' document nothing is sorted or computed, so a lone document keeps whatever
    ''' GrantAwardAmountChange it already had.
    ''' </summary>
    Private Sub UpdateGrantAwardAmountChange()

        'Calculate GrantAwardAmountChange
        If Me.m_GrantAwardDocuments IsNot Nothing AndAlso Me.m_GrantAwardDocuments.Count > 1 Then
            ' ToList builds a new list, so after this line the grant no longer uses any list
            ' object a caller obtained before the call.
            Me.m_GrantAwardDocuments = Me.m_GrantAwardDocuments.OrderByDescending(Function(_Item) _Item.EffectiveDate).ToList
            For i = 0 To Me.m_GrantAwardDocuments.Count - 2
                ' Each document's change is its amount minus that of the next older document, and
                ' the loop stops one short so the oldest is left untouched. Example: amounts 500
                ' (newest), 300 and 100 (oldest) give changes of 200 and 200, and the oldest
                ' document keeps its previous value.
                m_GrantAwardDocuments(i).GrantAwardAmountChange = Me.m_GrantAwardDocuments(i).GrantAwardAmount - Me.m_GrantAwardDocuments(i + 1).GrantAwardAmount
            Next
        End If
    End Sub

    Public Shared Function GetAllGrants(GrantTypeID As Integer, FederalFiscalYear As Integer) As IList(Of Grant)
        Return DataServicesFactory.GetFinanceDataService.GetAllGrants(GrantTypeID, FederalFiscalYear)
    End Function
    Public Shared Function GetGrantAmountforFoodandNSA(ParticipationMonth As ParticipationMonth, StateAgencyID As Integer) As List(Of Decimal)
        Return DataServicesFactory.GetFinanceDataService.GetGrantAmountforFoodandNSA(ParticipationMonth, StateAgencyID)
    End Function
    ''' <summary>
    ''' Returns the total amount of Current Food Grant by provided Federal Fiscal Year for the specified StAg.
    ''' </summary>
    ''' <returns>Amount of Current Food Grant for the specified StAg.</returns>
    Public Shared Function GetCurrentFoodGrantAmount(ByVal stateAgencyID As Integer, fedearalFiscalYearID As Integer) As Decimal
        Return DataServicesFactory.GetFinanceDataService.GetCurrentFoodGrantAmount(stateAgencyID, fedearalFiscalYearID)
    End Function

    ''' <summary>
    ''' Returns the total amount of Current Nsa Grant by provided Federal Fiscal Year for the specified StAg.
    ''' </summary>
    ''' <returns>Amount of Current Nsa Grant for the specified StAg.</returns>
    Public Shared Function GetCurrentNsaGrantAmount(ByVal stateAgencyID As Integer, fedearalFiscalYearID As Integer) As Decimal
        Return DataServicesFactory.GetFinanceDataService.GetCurrentNsaGrantAmount(stateAgencyID, fedearalFiscalYearID)
    End Function

    Public Shared Function GetGrantsByFundIDAndFiscalYear(FundID As Integer, fiscalYearID As Integer) As List(Of Grant)
        Return DataServicesFactory.GetFinanceDataService.GetGrantsByFundIDAndFiscalYear(FundID, fiscalYearID)
    End Function

    ''' <summary>
    ''' Only the grant ID is sent; this neither reads nor changes the IsDeleted flag on any Grant
    ''' instance in memory.
    ''' </summary>
    Public Shared Function FinishSoftDeletionOfGrant(GrantID As Integer) As Boolean
        Return DataServicesFactory.GetFinanceDataService.FinishSoftDeletionOfGrant(GrantID)
    End Function
End Class
