' Models one grant's allocation to a fund for a fiscal year, as serializable fields for the grant,
' fund and fiscal year plus an optional amount and percentage. Grant.AddGrantAllocation and
' Grant.AddorUpdate set GrantID and ID on these objects. An allocation added to an unsaved grant
' therefore carries GrantID 0 until that grant is saved. The shared functions pass state agency,
' fund and period queries straight to the finance data service and add no logic of their own.
Imports System.Runtime.Serialization
Imports Tormevo.Framework.Security

''' <summary>
''' This model class represents the grant allocation in the system.
''' </summary>
Public Class GrantAllocation : Inherits ModelBase


    Private _GrantID As Integer
    <DataMember()> Public Property GrantID() As Integer
        Get
            Return _GrantID
        End Get
        Set(ByVal value As Integer)
            _GrantID = value
        End Set
    End Property

    Private _FundID As Integer
    <DataMember()> Public Property FundID() As Integer
        Get
            Return _FundID
        End Get
        Set(ByVal value As Integer)
            _FundID = value
        End Set
    End Property

    ''' <summary>
    ''' Amount and percentage are both nullable and independent: nothing here derives one from the
    ''' other or requires either to be set.
    ''' </summary>
    Private _AllocationAmount As Nullable(Of Decimal)
    <DataMember()> Public Property AllocationAmount() As Nullable(Of Decimal)
        Get
            Return _AllocationAmount
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            _AllocationAmount = value
        End Set
    End Property

    Private _AllocationPercentage As Nullable(Of Decimal)
    <DataMember()> Public Property AllocationPercentage() As Nullable(Of Decimal)
        Get
            Return _AllocationPercentage
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            _AllocationPercentage = value
        End Set
    End Property

    Private _FiscalYearID As Integer
    <DataMember()> Public Property FiscalYearID() As Integer
        Get
            Return _FiscalYearID
        End Get
        Set(ByVal value As Integer)
            _FiscalYearID = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the grant allocation amount by provided fiscal year for the specified StAg.
    ''' </summary>
    ''' <returns>Amount of grant allocation amount for the specified StAg.</returns>
    Public Shared Function GetFundAmountByFiscalYear(ByVal stateAgencyID As Integer, fundID As Integer, fiscalYearID As Integer) As Decimal
        Return DataServicesFactory.GetFinanceDataService.GetStateAgencyFundAmountByFiscalYear(stateAgencyID, fundID, fiscalYearID)
    End Function

    Public Shared Function GetFMFoodAllocationAmount(StateAgencyID As Integer, FiscalYearID As Integer) As Decimal
        Return DataServicesFactory.GetFinanceDataService.GetFMFoodAllocationAmountByStateAgencyAndFiscalYear(StateAgencyID, FiscalYearID)
    End Function

    ''' <summary>
    ''' Unlike the neighbouring functions, which return a single Decimal total, this returns a list
    ''' of FundingByDate entries for the range, as built by the service.
    ''' </summary>
    Public Shared Function GetFundAmountByDateRange(ByVal stateAgencyID As Integer, fundID As Integer, startDate As DateTime, endDate As DateTime) As List(Of FundingByDate)
        Return DataServicesFactory.GetFinanceDataService.GetStateAgencyFundAmountByDateRange(stateAgencyID, fundID, startDate, endDate)
    End Function

    Public Shared Function GetBreastfeedingTargetAmount(ByVal stateAgencyID As Integer, fundID As Integer, fiscalYearID As Integer) As Decimal
        Return DataServicesFactory.GetFinanceDataService.GetBreastFeedingSpendingTarget(stateAgencyID, fundID, fiscalYearID)
    End Function

    ''' <summary>
    ''' Sends the whole allocation list and the state agency in a single call; the Boolean result
    ''' comes entirely from the service.
    ''' </summary>
    Public Shared Function DoMatchingStateFMAdminFundsExist(grantAllocations As List(Of GrantAllocation), stateAgencyID As Integer) As Boolean
        Return DataServicesFactory.GetFinanceDataService.DoMatchingStateFMAdminFundsExist(grantAllocations, stateAgencyID)
    End Function
End Class
