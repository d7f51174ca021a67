' Allocation of a fund budget to one agency, with per-category detail lines. Copy builds a
' detached duplicate of the agency and all of its details. FundBudgetID and the inherited ID are
' not carried over, so the copy starts out unattached to any budget.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class FundBudgetAgency
    Inherits ModelBase

    <DataMember()> _
    Public Property FundBudgetID() As Integer
        Get
            Return _FundBudgetID
        End Get
        Set(ByVal value As Integer)
            _FundBudgetID = value
        End Set
    End Property
    Private _FundBudgetID As Integer

    ''' <summary>
    ''' Both agency keys are nullable, and nothing in this class requires exactly one of them to be
    ''' set.
    ''' </summary>
    <DataMember()> _
    Public Property StateAgencyID() As Nullable(Of Integer)
        Get
            Return _StateAgencyID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _StateAgencyID = value
        End Set
    End Property
    Private _StateAgencyID As Nullable(Of Integer)

    <DataMember()> _
    Public Property LocalAgencyID() As Nullable(Of Integer)
        Get
            Return _LocalAgencyID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            _LocalAgencyID = value
        End Set
    End Property
    Private _LocalAgencyID As Nullable(Of Integer)

    <DataMember()> _
    Public Property FundAllocatedAmount() As Decimal
        Get
            Return _FundAllocatedAmount
        End Get
        Set(ByVal value As Decimal)
            _FundAllocatedAmount = value
        End Set
    End Property
    Private _FundAllocatedAmount As Decimal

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

#Region "Association Properties"

    <DataMember()> _
    Public Property Details() As List(Of FundBudgetAgencyDetail)
        Get
            Return _Details
        End Get
        Set(ByVal value As List(Of FundBudgetAgencyDetail))
            _Details = value
        End Set
    End Property
    Private _Details As List(Of FundBudgetAgencyDetail)

#End Region

#Region "Methods"

    ''' <summary>
    ''' Copies the agency keys, the allocated amount and the comment thread ID, while FundBudgetID
    ''' and ID stay at their defaults. The CommentThreadID value is shared, so the original and the
    ''' copy point at the same thread.
    ''' </summary>
    Public Function Copy() As FundBudgetAgency

        ' Create the budget agency copy

        Dim agency = New FundBudgetAgency With {
            .StateAgencyID = StateAgencyID,
            .LocalAgencyID = LocalAgencyID,
            .FundAllocatedAmount = FundAllocatedAmount,
            .CommentThreadID = CommentThreadID
        }

        ' Append detail copies to the new agency object

        If Details IsNot Nothing AndAlso Details.Count > 0 Then
            ' When Details is Nothing or empty, this branch is skipped and the copy's Details
            ' stays Nothing rather than becoming an empty list.
            agency.Details = New List(Of FundBudgetAgencyDetail)

            For Each detail In Details
                ' Each detail goes through its own Copy, so editing the new details never touches
                ' the originals. The copies' FundBudgetAgencyID is left unset here.
                agency.Details.Add(detail.Copy)
            Next
        End If

        ' Return the object

        Return agency

    End Function

#End Region

End Class
