' Sanction against a vendor or a family, holding amounts, a due date, transaction history and
' scanned documents. Its shared methods count and page sanctions by filter, link and unlink
' payments, save the comment thread, and save or delete sanction transactions, each by forwarding
' to the finance data service. Scanned documents take two paths. AddScannedDocument stamps this
' sanction's current ID on a document and keeps it in a lazily created local list, so ID should be
' set before it is called. SaveScannedDocuments and GetScannedDocuments write and read documents
' through the service.
Imports System.Runtime.Serialization
Imports Tormevo.Framework.Data

<DataContract()> _
Public Class Sanction
    Inherits ModelBase

    ''' <summary>
    ''' Whom a sanction is against, as a sanction search filters by it.
    ''' </summary>
    Public Enum SanctionType
        ''' <summary>
        ''' The explicit values 1 and 2 let the enum be compared or stored as integers, so changing
        ''' them would misread any value already saved.
        ''' </summary>
        Vendor = 1
        Family = 2
    End Enum

    ''' <summary>
    ''' VendorID and FamilyID are both nullable, one for each SanctionType case, and nothing in this
    ''' class stops both or neither being set.
    ''' </summary>
    <DataMember()> _
    Public Property VendorID() As Nullable(Of Integer)
        Get
            Return _VendorID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _VendorID = value
        End Set
    End Property
    Private _VendorID As Nullable(Of Integer)

    <DataMember()> _
    Public Property FamilyID() As Nullable(Of Integer)
        Get
            Return _FamilyID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _FamilyID = value
        End Set
    End Property
    Private _FamilyID As Nullable(Of Integer)

    ''' <summary>
    ''' Not nullable, so a sanction with no pre-transaction reads 0 here.
    ''' </summary>
    <DataMember()> _
    Public Property StateAccountingPreTransactionID() As Integer
        Get
            Return _StateAccountingPreTransactionID
        End Get
        Set(ByVal value As Integer)
            _StateAccountingPreTransactionID = value
        End Set
    End Property
    Private _StateAccountingPreTransactionID As Integer

    <DataMember()> _
    Public Property CaseNumber() As String
        Get
            Return _CaseNumber
        End Get
        Set(ByVal value As String)
            _CaseNumber = value
        End Set
    End Property
    Private _CaseNumber As String

    <DataMember()> _
    Public Property CommentThreadID() As Nullable(Of Integer)
        Get
            Return _CommentThreadID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _CommentThreadID = value
        End Set
    End Property
    Private _CommentThreadID As Nullable(Of Integer)

    <DataMember()> _
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Private _Name As String

    <DataMember()> _
    Public Property AlternateID() As String
        Get
            Return _AlternateID
        End Get
        Set(ByVal value As String)
            _AlternateID = value
        End Set
    End Property
    Private _AlternateID As String

    ''' <summary>
    ''' A stored flag, separate from ScannedDocuments; AddScannedDocument does not update it.
    ''' </summary>
    <DataMember()> _
    Public Property HasScannedDocuments() As Boolean
        Get
            Return _HasScannedDocuments
        End Get
        Set(ByVal value As Boolean)
            _HasScannedDocuments = value
        End Set
    End Property
    Private _HasScannedDocuments As Boolean

    <DataMember()> _
    Public Property DueDate() As Date
        Get
            Return _DueDate
        End Get
        Set(ByVal value As Date)
            _DueDate = value
        End Set
    End Property
    Private _DueDate As Date

    ''' <summary>
    ''' InitialAmount and BalanceDue are independent fields, and nothing in this class recalculates
    ''' the balance from TransactionHistory.
    ''' </summary>
    <DataMember()> _
    Public Property InitialAmount() As Decimal
        Get
            Return _InitialAmount
        End Get
        Set(ByVal value As Decimal)
            _InitialAmount = value
        End Set
    End Property
    Private _InitialAmount As Decimal

    <DataMember()> _
    Public Property BalanceDue() As Decimal
        Get
            Return _BalanceDue
        End Get
        Set(ByVal value As Decimal)
            _BalanceDue = value
        End Set
    End Property
    Private _BalanceDue As Decimal

    <DataMember()> _
    Public Property TransactionHistory() As List(Of SanctionTransactionHistory)
        Get
            Return _TransactionHistory
        End Get
        Set(ByVal value As List(Of SanctionTransactionHistory))
            _TransactionHistory = value
        End Set
    End Property
    Private _TransactionHistory As List(Of SanctionTransactionHistory)

    ''' <summary>
    ''' Backing field for ScannedDocuments. It starts as Nothing and is created on first read. It
    ''' has no DataMember attribute, so it is not serialized with the sanction.
    ''' </summary>
    Private m_ScannedDocuments As List(Of SanctionScannedDocument)

    ''' <summary>
    ''' Takes the same filter type as GetPage, so a caller can learn the total before requesting
    ''' pages.
    ''' </summary>
    Public Shared Function GetRecordCount(filter As SanctionFilter) As Integer

        ' Calculate the number of Sanctions found using the filter given

        Return DataServicesFactory.GetFinanceDataService.GetSanctionRecordCount(filter)

    End Function

    ''' <summary>
    ''' startRecord and recordCount pick the window and sortFields sets the order; all of them pass
    ''' unchanged to the data service.
    ''' </summary>
    Public Shared Function GetPage(startRecord As Integer, recordCount As Integer, sortFields As List(Of SortDescription), filter As SanctionFilter) As List(Of Sanction)

        ' Get the requested page of Sanctions

        Return DataServicesFactory.GetFinanceDataService.GetSanctionPage(startRecord, recordCount, sortFields, filter)

    End Function


    ''' <summary>
    ''' Shared, so it stores a thread ID against a sanction by key without loading it; the
    ''' CommentThreadID of any Sanction already in memory is not updated.
    ''' </summary>
    Public Shared Sub SaveCommentThread(sanctionID As Integer, commentThreadID As Integer)

        DataServicesFactory.GetFinanceDataService().SaveSanctionCommentThreadID(sanctionID, commentThreadID)

    End Sub


    ''' <summary>
    ''' Ties a payment transaction to a sanction pre-transaction; UnlinkPayment undoes the link
    ''' using only the transaction ID.
    ''' </summary>
    Public Shared Sub LinkPayment(pretransactionID As Integer, transactionID As Integer)

        DataServicesFactory.GetFinanceDataService().LinkSanctionPayment(pretransactionID, transactionID)

    End Sub


    Public Shared Sub UnlinkPayment(transactionID As Integer)

        DataServicesFactory.GetFinanceDataService().UnlinkSanctionPayment(transactionID)

    End Sub


    ''' <summary>
    ''' Returns the integer from SaveSanctionTransaction, and nothing here writes it back onto the
    ''' SanctionToPayment passed in.
    ''' </summary>
    Public Shared Function SaveTransaction(transaction As SanctionToPayment) As Integer

        Return DataServicesFactory.GetFinanceDataService().SaveSanctionTransaction(transaction)

    End Function


    Public Shared Sub DeleteTransaction(sanctionToPaymentID As Integer)

        DataServicesFactory.GetFinanceDataService().DeleteSanctionTransaction(sanctionToPaymentID)

    End Sub

    ''' <summary>
    ''' The getter creates an empty list on first use, so AddScannedDocument can call Add without a
    ''' null check. The private setter copies the given sequence with ToList, so later changes to
    ''' the source do not reach this list.
    ''' </summary>
    Public Property ScannedDocuments As IList(Of SanctionScannedDocument)
        Get
            If m_ScannedDocuments Is Nothing Then
                m_ScannedDocuments = New List(Of SanctionScannedDocument)
            End If
            Return m_ScannedDocuments
        End Get
        Private Set(value As IList(Of SanctionScannedDocument))
            m_ScannedDocuments = value.ToList()
        End Set
    End Property

    ''' <summary>
    ''' Adds a scanned document to this Sanction's collection of documents.
    ''' </summary>
    Public Overridable Sub AddScannedDocument(scannedDoc As SanctionScannedDocument)

        ' Set the SanctionID FK for the document 
        scannedDoc.SanctionID = Me.ID

        ' now add the SanctionDocuments obj to this Sanction's collection
        ScannedDocuments.Add(scannedDoc)

    End Sub

    ''' <summary>
    ''' Saves the given scanned documents through the finance data service.
    ''' </summary>
    Public Shared Function SaveScannedDocuments(documents As List(Of SanctionScannedDocument)) As List(Of Integer)

        ' Sends the whole list in one call and returns the service's list of integers unchanged.
        Return DataServicesFactory.GetFinanceDataService.SaveSanctionScannedDocuments(documents)

    End Function

    ''' <summary>
    ''' Retrieves all the associated SanctionScannedDocument entities where the FK matches the Sanction PK.
    ''' </summary>
    Public Function GetScannedDocuments() As List(Of SanctionScannedDocument)

        ' Reads through the service by this sanction's current ID and does not look at the local
        ' ScannedDocuments list.
        Return DataServicesFactory.GetFinanceDataService.GetSanctionScannedDocuments(Me.ID)

    End Function

End Class
