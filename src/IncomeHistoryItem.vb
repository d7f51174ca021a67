' Serializable snapshot of one income contact. The constructor copies scalar values from an
' IncomeContact. The income and adjunct detail lists are loaded later, by
' GetIncomeContactAllDetails, through the certification data service. Callers must run that method
' before reading IncomeDetails or AdjunctDetails, which return Nothing until then.
' SelfDeclaredIncomeRange resolves its stored ID against the shared
' IncomeContact.SelfDeclaredIncomeRanges list on every read.
Imports System.Runtime.Serialization

<DataContract()>
Public Class IncomeHistoryItem

    <DataMember()>
    Public Property IncomeContactID As Integer

    <DataMember()>
    Public Property ContactDate As DateTime

    <DataMember()>
    Public Property FamilyCount As Integer

    <DataMember()>
    Public Property ExpectedInfantCount As Integer?

    <DataMember()>
    Public Property TotalIncome As Decimal?

    <DataMember()>
    Public Property ctTotalIncomeFrequencyID As Integer?

    <DataMember()>
    Public Property FamilyEligible As Boolean?

    <DataMember()>
    Public Property lkZeroIncomeReasonID As Integer?

    <DataMember()>
    Public Property SelfDeclaredIncome As Decimal?

    <DataMember()>
    Public Property SelfDeclaredIncomeRangeID As Integer?

    Public ReadOnly Property SelfDeclaredIncomeRange As SelfDeclaredIncomeRange
        Get
            ' Only a positive ID is looked up. Single throws if the list has no entry with that ID
            ' or has more than one.
            If Me.SelfDeclaredIncomeRangeID.HasValue AndAlso Me.SelfDeclaredIncomeRangeID.Value > 0 Then
                Return (From _SR In IncomeContact.SelfDeclaredIncomeRanges Where _SR.ID = Me.SelfDeclaredIncomeRangeID.Value Select _SR).Single
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Both lists stay Nothing until GetIncomeContactAllDetails fills them. They carry no
    ''' DataMember mark, so serialization does not include them.
    ''' </summary>
    Private m_IncomeDetails As IList(Of Model.IncomeDetail)
    Private m_AdjunctDetails As IList(Of Model.AdjunctDetail)

    <DataMember()>
    Public Property ScannedDocuments As List(Of ContactScannedDocument)

    Public ReadOnly Property IncomeDetails As IList(Of Model.IncomeDetail)
        Get
            Return Me.m_IncomeDetails
        End Get
    End Property

    Public ReadOnly Property AdjunctDetails As IList(Of Model.AdjunctDetail)
        Get
            Return Me.m_AdjunctDetails
        End Get
    End Property

    <DataMember()>
    Public Property CommentThreadID As Integer?

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies only scalar values, with IsFamilyEligible mapped to FamilyEligible. ScannedDocuments
    ''' and both detail lists are left unset.
    ''' </summary>
    Sub New(Item As IncomeContact)
        Me.ContactDate = Item.ContactDate
        Me.IncomeContactID = Item.ID
        Me.FamilyCount = Item.FamilyCount
        Me.ExpectedInfantCount = Item.ExpectedInfantCount
        Me.TotalIncome = Item.TotalIncome
        Me.ctTotalIncomeFrequencyID = Item.ctTotalIncomeFrequencyID
        Me.FamilyEligible = Item.IsFamilyEligible
        Me.lkZeroIncomeReasonID = Item.lkZeroIncomeReasonID
        Me.SelfDeclaredIncome = Item.SelfDeclaredIncome
        Me.SelfDeclaredIncomeRangeID = Item.SelfDeclaredIncomeRangeID
        Me.CommentThreadID = Item.CommentThreadID
    End Sub

    Public Sub GetIncomeContactAllDetails()

        ' Loads only while both lists are still Nothing, so a second call does not reach the data
        ' service again.
        If m_AdjunctDetails Is Nothing AndAlso m_IncomeDetails Is Nothing Then
            Dim _IncomeDetails As New List(Of Model.IncomeDetail)
            Dim _AdjunctDetails As New List(Of Model.AdjunctDetail)
            Dim db As ICertificationDataService
            db = DataServicesFactory.GetCertificationDataService
            ' The service fills the two new lists in place for this contact ID. They are stored in
            ' the fields only after the call returns.
            db.GetIncomeContactAllDetailsByID(Me.IncomeContactID, _IncomeDetails, _AdjunctDetails)
            m_IncomeDetails = _IncomeDetails
            m_AdjunctDetails = _AdjunctDetails
        End If

    End Sub

End Class
