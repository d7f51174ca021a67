' Holds one local agency's row of a named trial caseload and allocation run for a fiscal year,
' with LocalAgency and FiscalYear objects loaded on first read from their IDs. The ID setters drop
' a cached object only when the ID actually changes, and the object setters write the ID straight
' into the backing field. The shared methods forward lookups and the batch save to the finance
' data service without further processing.
Imports System.Runtime.Serialization

<DataContract()>
Public Class CaseloadTrialLocalAgency
    Inherits ModelBase

    Private m_LocalAgencyID As Integer
    Private m_FiscalYearID As Integer
    Private m_LocalAgency As LocalAgency
    Private m_FiscalYear As FiscalYear

#Region "Properties"

    <DataMember()>
    Public Property LocalAgencyID As Integer
        Set(value As Integer)
            If m_LocalAgencyID <> value Then
                m_LocalAgencyID = value
                ' Clearing the cached agency makes the next LocalAgency read fetch the record for
                ' the new ID.
                m_LocalAgency = Nothing
            End If
        End Set
        Get
            Return m_LocalAgencyID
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
    Public Property TrialAllocationName As String

    <DataMember()>
    Public Property AllocationAmount As Nullable(Of Decimal)

    <DataMember()>
    Public Property CalculatedAllocationAmount As Nullable(Of Decimal)

#End Region

#Region " Child Properties "

    Public Property LocalAgency As LocalAgency
        Get
            ' Fetches only when the cache is empty and the ID is positive; an ID of 0 yields
            ' Nothing without a lookup.
            If m_LocalAgency Is Nothing And LocalAgencyID > 0 Then m_LocalAgency = LocalAgency.GetLocalAgency(LocalAgencyID)
            Return m_LocalAgency
        End Get

        Set(value As LocalAgency)
            m_LocalAgency = value
            ' Bypasses the LocalAgencyID setter so the assigned object stays cached; Nothing
            ' resets the ID to 0.
            m_LocalAgencyID = If(value IsNot Nothing, value.ID, 0)
        End Set
    End Property

    Public Property FiscalYear As FiscalYear
        Get
            ' Same lazy rule as LocalAgency: an empty cache plus a positive FiscalYearID triggers
            ' one lookup, after which the object is reused.
            If m_FiscalYear Is Nothing And FiscalYearID > 0 Then m_FiscalYear = FiscalYear.GetByID(FiscalYearID)
            Return m_FiscalYear
        End Get
        Set(value As FiscalYear)
            m_FiscalYear = value
            ' Assigning Nothing leaves FiscalYearID at 0, which stops the getter from looking
            ' anything up.
            m_FiscalYearID = If(value IsNot Nothing, value.ID, 0)
        End Set
    End Property

    <DataMember()>
    Public Property PriorYearCaseload As Integer

    <DataMember()>
    Public Property PriorYearParticipation As Integer

    <DataMember()>
    Public Property CurrentYearMonthlyCaseloadSeasonalCoefficient As List(Of Decimal)

    <DataMember()>
    Public Property CurrentYearMonthlyParticipation As List(Of Integer)


#End Region

#Region "Public Methods for both State and Local Agencies"

    ''' <summary>
    ''' Returns the finance data service's integer for the agency, year and trial name unchanged; it
    ''' calls a different service method than GetCaseloadTrialAssignment.
    ''' </summary>
    Public Shared Function GetCaseloadAssignment(localAgencyID As Integer, fiscalyearID As Integer, TrialAllocationName As String) As Integer
        Return DataServicesFactory.GetFinanceDataService().GetCaseloadAssignmentTrialLocalAgency(localAgencyID, fiscalyearID, TrialAllocationName)
    End Function

    Public Shared Function GetCaseloadTrialAssignment(localAgencyID As Integer, fiscalYearID As Integer, TrialAllocationname As String) As Integer
        Return DataServicesFactory.GetFinanceDataService().GetCaseloadTrialAssignmentLocalAgency(localAgencyID, fiscalYearID, TrialAllocationname)
    End Function
    ''' <summary>
    ''' Save a list of Caseload Assignments.
    ''' </summary>
    Public Shared Sub SaveList(caseloads As List(Of CaseloadTrialLocalAgency))
        DataServicesFactory.GetFinanceDataService().SaveCaseloadTrialLocalAgencyList(caseloads)
    End Sub

#End Region

End Class
