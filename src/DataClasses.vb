' Defines two serializable result types for finance screens: monthly caseload monitoring rows and
' fund allocation details for each local agency. The shared methods of each type do no work of
' their own. They pass their arguments to the finance data service from DataServicesFactory and
' return its list. CaseloadMonitorData rows are tagged with category, subcategory and fiscal-year
' enums. FundAllocationDetailSearchResult derives a variance against the prior version of the
' allocation.
#Region "Imports"

Imports System.Runtime.Serialization

#End Region

<DataContract()>
Partial Public Class CaseloadMonitorData

#Region "Constructors"

#End Region

#Region "Properties"

    <DataMember()>
    Public Property Header As String

    ''' <summary>
    ''' Holds one value per month; the Category, Subcategory and Year tags say which measure these
    ''' numbers hold.
    ''' </summary>
    <DataMember()>
    Public Property MonthlyData As List(Of Decimal)

    <DataMember()>
    Public Property Category As DataCategory

    <DataMember()>
    Public Property Subcategory As DataSubcategory

    <DataMember()>
    Public Property Year As FiscalYear

#End Region

#Region "Methods"

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The three GetBy methods differ only in scope (state agency, local agency or clinic), each
    ''' for the given fiscal year ID.
    ''' </summary>
    Public Shared Function GetByStateAgency(ByVal stateAgencyID As Int32, ByVal fiscalYearID As Int32) As List(Of CaseloadMonitorData)

        Return (DataServicesFactory.GetFinanceDataService().GetCaseloadMonitoringByStateAgency(stateAgencyID, fiscalYearID))

    End Function

    Public Shared Function GetByLocalAgency(ByVal localAgencyID As Int32, ByVal fiscalYearID As Int32) As List(Of CaseloadMonitorData)

        Return (DataServicesFactory.GetFinanceDataService().GetCaseloadMonitoringByLocalAgency(localAgencyID, fiscalYearID))

    End Function

    Public Shared Function GetByClinic(ByVal clinicID As Int32, ByVal fiscalYearID As Int32) As List(Of CaseloadMonitorData)

        Return (DataServicesFactory.GetFinanceDataService().GetCaseloadMonitoringByClinic(clinicID, fiscalYearID))

    End Function

#End Region

#Region "Enumerations"

    Public Enum DataCategory

        CaseloadStatistic
        CategoryParticipation

    End Enum

    ''' <summary>
    ''' Members take implicit values by position, starting at zero, so Caseload is 0 and Enrollment
    ''' is 9. Inserting a member renumbers every member after it.
    ''' </summary>
    Public Enum DataSubcategory

        Caseload
        Participation
        Variance
        AchievementRate
        ForecastedCaseload
        ForecastedVariance
        ForecastedAchievementRate
        NonParticipationRate
        NoRedeemRate

        ' Caseload Statistics
        Enrollment
        ParticipationToEnrollment
        PregnantWoman
        FullyBreastfeedingWoman
        PartiallyBreastfeedingWoman
        PostpartumWoman
        FullyBreastfedInfant
        PartiallyBreastfedInfant
        FullyFormulaFedInfant
        Child

    End Enum

    Public Enum FiscalYear

        Current
        Previous

    End Enum

#End Region

End Class

<DataContract()>
Partial Public Class FundAllocationDetailSearchResult

#Region "Constructors"

#End Region

#Region "Properties"

    <DataMember>
    Public Property LocalAgencyID As Int32

    <DataMember>
    Public Property LocalAgencyName As String
    <DataMember>
    Public Property AllocationAmount As Decimal

    <DataMember>
    Public Property PriorYearAllocationAmount As Decimal?

    ''' <summary>
    ''' Nothing when the service supplies no earlier version; PriorVersionVariance depends on this.
    ''' </summary>
    <DataMember>
    Public Property PriorVersionAllocationAmount As Decimal?

    <DataMember>
    Public Property CreatedDate As Date

    <DataMember>
    Public Property CreatedByAppUserID As Int32

    <DataMember>
    Public Property LastModifiedDate As Date

    <DataMember>
    Public Property LastModifiedByAppUserID As Int32

    ''' <summary>
    ''' Current allocation minus the prior version's amount, for example 1000 − 800 = 200. It stays
    ''' Nothing instead of treating a missing prior version as zero.
    ''' </summary>
    Public ReadOnly Property PriorVersionVariance As Decimal?
        Get

            If Me.PriorVersionAllocationAmount.HasValue Then

                Return (Me.AllocationAmount - Me.PriorVersionAllocationAmount.Value)

            Else

                Return Nothing

            End If

        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' FundID, fiscal year and version are passed through unchanged. The two methods differ only in
    ''' whether a local or a state agency ID scopes the search.
    ''' </summary>
    Public Shared Function GetFundAllocationDetailsByLocalAgencyID(ByVal FundID As Integer, ByVal FiscalYearID As Integer, ByVal LocalAgencyID As Integer, ByVal version As Integer) As List(Of FundAllocationDetailSearchResult)

        Return (DataServicesFactory.GetFinanceDataService().GetFundAllocationDetailsByLocalAgencyID(FundID, FiscalYearID, LocalAgencyID, version))

    End Function

    Public Shared Function GetFundAllocationDetailsByStateAgencyID(ByVal FundID As Integer, ByVal FiscalYearID As Integer, ByVal StateAgencyID As Integer, ByVal version As Integer) As List(Of FundAllocationDetailSearchResult)

        Return (DataServicesFactory.GetFinanceDataService().GetFundAllocationDetailsByStateAgencyID(FundID, FiscalYearID, StateAgencyID, version))

    End Function

#End Region

End Class
