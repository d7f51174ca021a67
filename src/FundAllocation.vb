' Holds one versioned allocation of a fund for a fiscal year, with rows per local agency and rows
' per clinic, and sends every load and save to the finance data service. Both child collections
' are created on first read, so callers can add rows without null checks. AddOrUpdate and
' SaveClinics each hand the whole allocation to the service, take back the parent ID and a list of
' child IDs, and write those IDs into the matching rows by position. The shared functions pass
' their arguments to the service and return its result as is.
Imports System.Runtime.Serialization

Public Class FundAllocation
    Inherits ModelBase


#Region "Class Properties"

#Region "Primitives"

    <DataMember()>
    Public Property FundID As Integer

    <DataMember()>
    Public Property FiscalYearID As Integer

    <DataMember()>
    Public Property Version As Integer

    <DataMember()>
    Public Property StateAllocation As Decimal

    <DataMember()>
    Public Property IsPublished As Boolean

    <DataMember()>
    Public Overridable Property CommentThreadID As Nullable(Of Integer)

#End Region

#Region "Collections"

    <DataMember()>
    Public Property FundAllocationDetails As List(Of FundAllocationDetail)
        Get
            ' The getter never returns Nothing. A Nothing given to the setter is stored, and the
            ' next read replaces it with a new empty list.
            If m_FundAllocationDetails Is Nothing Then
                m_FundAllocationDetails = New List(Of FundAllocationDetail)
            End If
            Return m_FundAllocationDetails
        End Get
        Set(ByVal value As List(Of FundAllocationDetail))
            m_FundAllocationDetails = value
        End Set
    End Property
    Private m_FundAllocationDetails As List(Of FundAllocationDetail)

    <DataMember()>
    Public Property FundAllocationDetailClinics As List(Of FundAllocationDetailClinic)
        Get
            If m_FundAllocationDetailClinics Is Nothing Then
                m_FundAllocationDetailClinics = New List(Of FundAllocationDetailClinic)
            End If
            Return m_FundAllocationDetailClinics
        End Get
        Set(ByVal value As List(Of FundAllocationDetailClinic))
            m_FundAllocationDetailClinics = value
        End Set
    End Property
    Private m_FundAllocationDetailClinics As List(Of FundAllocationDetailClinic)

#End Region

#Region "Complex"

    Public Property FiscalYear As FiscalYear
        Get
            ' An Integer compared with Nothing is compared with 0. An ID of 0 therefore skips the
            ' lookup and returns Nothing. Any other ID fetches the fiscal year once and caches it
            ' for later reads.
            If m_FiscalYear Is Nothing AndAlso (Me.FiscalYearID <> Nothing) Then
                m_FiscalYear = DataServicesFactory.GetFinanceDataService().GetFiscalYearByID(FiscalYearID)
                Return m_FiscalYear
            Else
                Return m_FiscalYear
            End If
        End Get
        Set(ByVal value As FiscalYear)
            ' A Nothing value is ignored, so this setter cannot clear the link. The cached fiscal
            ' year and FiscalYearID both stay as they were.
            If value IsNot Nothing Then
                m_FiscalYear = value
                FiscalYearID = value.ID
            End If
        End Set
    End Property
    Private m_FiscalYear As FiscalYear

#End Region

#End Region

#Region "Class Methods"

    ''' <summary>
    ''' add or update a fund allocation in the database
    ''' </summary>
    Public Sub AddOrUpdate()

        ' The loop below reads this list by index after the call. By the time the call returns it
        ' must hold one ID per detail row, in FundAllocationDetails order.
        Dim fundAllocationDetailIDs As List(Of Integer) = Nothing
        ' Me.ID is overwritten with the service's return value, which is how a new allocation gets
        ' its key.
        Me.ID = DataServicesFactory.GetFinanceDataService().AddOrUpdateFundAllocation(Me, fundAllocationDetailIDs)

        ' IDs are matched to rows purely by position. For example, with three details and returned
        ' IDs 41, 42 and 43, row 0 gets 41 and row 2 gets 43. Every row also gets this
        ' allocation's ID as its FundAllocationID. An ID list shorter than the detail list makes
        ' the indexer throw.
        For i = 0 To Me.FundAllocationDetails.Count - 1
            Me.FundAllocationDetails.Item(i).ID = fundAllocationDetailIDs(i)
            Me.FundAllocationDetails.Item(i).FundAllocationID = Me.ID
        Next
    End Sub

    ''' <summary>
    ''' add or update a fund allocation in the database
    ''' </summary>
    Public Sub SaveClinics()

        ' The clinic rows follow the same rule. This list must hold one ID per
        ' FundAllocationDetailClinics entry, in the same order, once the call returns.
        Dim fundAllocationDetailClinicsIDs As List(Of Integer) = Nothing
        Me.ID = DataServicesFactory.GetFinanceDataService().FundAllocationSaveClinics(Me, fundAllocationDetailClinicsIDs)

        For i = 0 To Me.FundAllocationDetailClinics.Count - 1
            Me.FundAllocationDetailClinics.Item(i).ID = fundAllocationDetailClinicsIDs(i)
            Me.FundAllocationDetailClinics.Item(i).FundAllocationID = Me.ID
        Next
    End Sub

    ''' <summary>
    ''' Every shared member below is a single call to the finance data service and does no caching
    ''' or checking of its own.
    ''' </summary>
    Public Shared Function GetLastThreeYearsFundAllocations(ByVal FundID As Integer, ByVal FiscalYearID As Integer) As IList(Of FundAllocation)
        Return DataServicesFactory.GetFinanceDataService().GetLastThreeYearsFundAllocations(FundID, FiscalYearID)
    End Function

    Public Shared Function GetFundAmountByFiscalYear(localAgencyID As Integer, fundID As Integer, fiscalYearID As Integer) As Decimal
        Return DataServicesFactory.GetFinanceDataService().GetLocalAgencyFundAmountByFiscalYear(localAgencyID, fundID, fiscalYearID)
    End Function

    Public Shared Function GetFundAmountByDateRange(localAgencyID As Integer, fundID As Integer, startDate As Date, endDate As Date) As List(Of FundingByDate)
        Return DataServicesFactory.GetFinanceDataService().GetLocalAgencyFundAmountByDateRange(localAgencyID, fundID, startDate, endDate)
    End Function

    ''' <summary>
    ''' Each entry in the result pairs a text label with a decimal amount, in whatever order the
    ''' service supplies.
    ''' </summary>
    Public Shared Function GetBreakdownByFiscalYear(fundID As Integer, fiscalYearID As Integer, localAgencyID As Integer) As List(Of Tuple(Of String, Decimal))
        Return DataServicesFactory.GetFinanceDataService().GetLocalAgencyFundBreakdownByFiscalYear(fundID, fiscalYearID, localAgencyID)
    End Function

    Public Shared Function GetFMFoodAllocationAmount(LocalAgencyID As Integer, FiscalYearID As Integer) As Decimal
        Return DataServicesFactory.GetFinanceDataService().GetFMFoodAllocationAmountByLocalAgencyAndFiscalYear(LocalAgencyID, FiscalYearID)
    End Function

    Public Shared Function GetFundBudgetsByLocalAgency(localAgencyID As Integer, fiscalYearID As Integer) As Dictionary(Of Integer, Decimal)
        Return DataServicesFactory.GetFinanceDataService().GetFundBudgetsByLocalAgency(localAgencyID, fiscalYearID)
    End Function

    Public Shared Function GetFundBudgets(fundID As Integer, fiscalYearID As Integer) As Dictionary(Of Integer, Decimal)
        Return DataServicesFactory.GetFinanceDataService().GetBudgetsByFund(fundID, fiscalYearID)
    End Function

    Public Shared Function GetStateBudget(fundID As Integer, fiscalYearID As Integer) As Decimal
        Return DataServicesFactory.GetFinanceDataService().GetStateBudgetByFund(fundID, fiscalYearID)
    End Function

    ''' <summary>
    ''' The result maps an integer key to a DateTime, as returned by GetFundAllocationVersions.
    ''' </summary>
    Public Shared Function GetVersions(fundID As Integer, fiscalYearID As Integer) As Dictionary(Of Integer, DateTime)
        Return DataServicesFactory.GetFinanceDataService().GetFundAllocationVersions(fundID, fiscalYearID)
    End Function

    Public Shared Function GetLatestAllocation(fundID As Integer, fiscalYearID As Integer) As FundAllocation
        Return DataServicesFactory.GetFinanceDataService().GetFundAllocationLatestVersion(fundID, fiscalYearID)
	End Function

    Public Shared Function GetLastestAllocationAllAgencies(fundID As Integer, fiscalYearID As Integer) As FundAllocation
        Return DataServicesFactory.GetFinanceDataService().GetFundAllocationLastestVersionAllAgencies(fundID, fiscalYearID)
	End Function

	''' <summary>
	''' Overload that narrows to one local agency. The two-argument form below calls a different
	''' service method, GetFundAllocationLatestVersionAllClinicsByState.
	''' </summary>
	Public Shared Function GetLatestAllocationAllClinics(localAgencyID As Integer, fundID As Integer, fiscalYearID As Integer) As FundAllocation
        Return DataServicesFactory.GetFinanceDataService().GetFundAllocationLatestVersionAllClinics(localAgencyID, fundID, fiscalYearID)
	End Function

    Public Shared Function GetLatestAllocationAllClinics(fundID As Integer, fiscalYearID As Integer) As FundAllocation
        Return DataServicesFactory.GetFinanceDataService().GetFundAllocationLatestVersionAllClinicsByState(fundID, fiscalYearID)
    End Function

#End Region

End Class
