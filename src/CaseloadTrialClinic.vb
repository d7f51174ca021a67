' Holds one clinic's row of a named trial caseload and allocation run for a fiscal year, with
' Clinic and FiscalYear objects loaded on first read from their integer IDs. Changing an ID drops
' the cached object so the next read reloads it, while assigning an object writes its ID straight
' into the backing field. SaveList either hands the batch to the finance data service or, given a
' FinanceContext, stamps every row with the next version number for its trial name and inserts
' them together.
Imports System.Runtime.Serialization

<DataContract()>
Public Class CaseloadTrialClinic
    Inherits ModelBase

    Private m_ClinicID As Integer
    Private m_FiscalYearID As Integer
    Private m_Clinic As Clinic
    Private m_FiscalYear As FiscalYear

#Region "Properties"

    <DataMember()>
    Public Property ClinicID As Integer
        Set(value As Integer)
            If m_ClinicID <> value Then
                m_ClinicID = value
                ' Dropping the cached clinic makes the Clinic getter fetch the one matching the
                ' new ID; assigning the same ID keeps the cache.
                m_Clinic = Nothing
            End If
        End Set
        Get
            Return m_ClinicID
        End Get
    End Property

    <DataMember()>
    Public Property FiscalYearID As Integer
        Set(value As Integer)
            If m_FiscalYearID <> value Then
                m_FiscalYearID = value
                m_FiscalYear = Nothing
            End If
        End Set
        Get
            Return m_FiscalYearID
        End Get
    End Property

    <DataMember()>
    Public Property CaseloadAmount As Integer

    <DataMember()>
    Public Property CalculatedCaseloadAmount As Nullable(Of Integer)

    <DataMember()>
    Public Property OverThresholdPercent As Decimal

    <DataMember()>
    Public Property UnderThresholdPercent As Decimal

    <DataMember()>
    Public Property IsPublished As Boolean

    <DataMember()>
    Public Property PublishReminderDate As Nullable(Of Date)

    <DataMember()>
    Public Property Version As Integer

    <DataMember()>
    Public Property AllocationAmount As Nullable(Of Decimal)

    <DataMember()>
    Public Property CalculatedAllocationAmount As Nullable(Of Decimal)

#End Region

#Region " Child Properties "

    Public Property Clinic As Clinic
        Get
            ' Loads only when nothing is cached and the ID is positive, so an ID of 0 returns
            ' Nothing without a lookup.
            If m_Clinic Is Nothing And ClinicID > 0 Then m_Clinic = Clinic.GetClinic(ClinicID)
            Return m_Clinic
        End Get
        Set(value As Clinic)
            m_Clinic = value
            ' Writes the backing field directly rather than through ClinicID, so the object just
            ' assigned is not cleared; assigning Nothing resets the ID to 0.
            m_ClinicID = If(value IsNot Nothing, value.ID, 0)
        End Set
    End Property

    Public Property FiscalYear As FiscalYear
        Get
            If m_FiscalYear Is Nothing And FiscalYearID > 0 Then m_FiscalYear = FiscalYear.GetByID(FiscalYearID)
            Return m_FiscalYear
        End Get
        Set(value As FiscalYear)
            m_FiscalYear = value
            m_FiscalYearID = If(value IsNot Nothing, value.ID, 0)
        End Set
    End Property

    <DataMember()>
    Public Property PriorYearCaseload As Integer

    <DataMember()>
    Public Property PriorYearEnrollment As Integer

    <DataMember()>
    Public Property PriorYearParticipation As Integer

    <DataMember()>
    Public Property CurrentYearMonthlyCaseloadSeasonalCoefficient As List(Of Decimal)

    <DataMember()>
    Public Property CurrentYearMonthlyParticipation As List(Of Integer)

    <DataMember()>
    Public Property CurrentYearEnrollment As Integer

    <DataMember()>
    Public Property TrialAllocationName As String

#End Region

#Region " Public methods for saving and retrieving data "

    Public Shared Sub SaveList(caseloads As List(Of CaseloadTrialClinic), Optional financeContext As FinanceContext = Nothing)
        Dim maxVersion As Integer
        Dim displayOrderList As List(Of Integer)

        If financeContext Is Nothing Then
            DataServicesFactory.GetFinanceDataService().SaveCaseloadTrialClinicList(caseloads)
        Else
            ' Only the first row's trial name decides the version, so on this path the list must
            ' be non-empty and all rows are treated as one run; lower-casing both sides makes the
            ' name match case-insensitive.
            Dim allocationName = LCase(caseloads.First().TrialAllocationName)
            ' Picks the highest stored Version for that name; with no matching rows FirstOrDefault
            ' yields 0.
            Dim allocationAndVersion = financeContext.CaseloadTrialClinics.Where(Function(_sac) LCase(_sac.TrialAllocationName) = allocationName).OrderByDescending(Function(_sac) _sac.Version).Select(Function(_sac) _sac.Version).FirstOrDefault()
            ' Example: stored versions 1, 2 and 3 give 4 for this batch; no prior rows give 1.
            If allocationAndVersion > 0 Then
                maxVersion = allocationAndVersion + 1
            Else
                maxVersion = 1
            End If

            displayOrderList = New List(Of Integer)
            For Each Caseload As CaseloadTrialClinic In caseloads
                Caseload.Version = maxVersion
                financeContext.CaseloadTrialClinics.AddObject(Caseload)
            Next
            ' Rows are only added to the context until this call writes them all at once.
            financeContext.SaveChanges()
        End If
    End Sub

    ''' <summary>
    ''' Passes the arguments straight to the finance data service and returns its integer unchanged.
    ''' </summary>
    Public Shared Function GetCaseloadAllocationExcludingLocalAgency(localAgencyID As Integer, fiscalYearID As Integer, TrialAllocationName As String) As Integer
        Return DataServicesFactory.GetFinanceDataService().GetClinicCaseloadExcludingLocalAgency(localAgencyID, fiscalYearID, TrialAllocationName)
    End Function

#End Region

End Class
