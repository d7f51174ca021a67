' One budget line of a fund budget agency: an amount recorded against an expense or revenue
' category. Copy produces a detached duplicate for FundBudgetAgency.Copy to collect.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class FundBudgetAgencyDetail
    Inherits ModelBase

    <DataMember()> _
    Public Property FundBudgetAgencyID() As Integer
        Get
            Return _FundBudgetAgencyID
        End Get
        Set(ByVal value As Integer)
            _FundBudgetAgencyID = value
        End Set
    End Property
    Private _FundBudgetAgencyID As Integer

    ''' <summary>
    ''' Category key stored as a raw integer; an unassigned value reads as 0.
    ''' </summary>
    <DataMember()> _
    Public Property ctExpenseRevenueCategoryID() As Integer
        Get
            Return _ctExpenseRevenueCategoryID
        End Get
        Set(ByVal value As Integer)
            _ctExpenseRevenueCategoryID = value
        End Set
    End Property
    Private _ctExpenseRevenueCategoryID As Integer

    <DataMember()> _
    Public Property BudgetAmount() As Decimal
        Get
            Return _BudgetAmount
        End Get
        Set(ByVal value As Decimal)
            _BudgetAmount = value
        End Set
    End Property
    Private _BudgetAmount As Decimal

#Region "Methods"

    ''' <summary>
    ''' Carries over only the category and the amount, leaving FundBudgetAgencyID and ID at their
    ''' defaults. That matches FundBudgetAgency.Copy, whose new agency also has no ID yet to point
    ''' at.
    ''' </summary>
    Public Function Copy() As FundBudgetAgencyDetail

        ' Create the budget agency detail copy

        Dim detail = New FundBudgetAgencyDetail With {
            .ctExpenseRevenueCategoryID = ctExpenseRevenueCategoryID,
            .BudgetAmount = BudgetAmount
        }

        ' Return the object

        Return detail

    End Function

#End Region

End Class
