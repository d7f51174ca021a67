' Holds a state agency's caseload amount, thresholds, fund and state allocation for one named
' trial run and fiscal year, with no cached child objects. GetCaseloadAssignmentValue reads the
' record through the finance data service and packs three of its values into a tuple, and Save
' writes one record back through the same service.
Imports System.Runtime.Serialization

<DataContract()>
Public Class CaseloadTrialStateAgency
    Inherits ModelBase

    Private m_StateAgencyID As Integer
    Private m_FiscalYearID As Integer

#Region "Properties"

    <DataMember()>
    Public Property StateAgencyID As Integer
        Set(value As Integer)
            ' No cached object depends on this ID, so the change check only skips an identical
            ' assignment.
            If Me.m_StateAgencyID <> value Then
                Me.m_StateAgencyID = value
            End If
        End Set
        Get
            Return Me.m_StateAgencyID
        End Get
    End Property

    <DataMember()>
    Public Property FiscalYearID As Integer
        Get
            Return Me.m_FiscalYearID
        End Get
        Set(value As Integer)
            m_FiscalYearID = value
        End Set
    End Property

    <DataMember()>
    Public Property CaseloadAmount As Integer

    <DataMember()>
    Public Property OverThresholdPercent As Decimal

    <DataMember()>
    Public Property UnderThresholdPercent As Decimal

    <DataMember()>
    Public Property Version As Integer
    <DataMember()>
    Public Property CommentThreadID As Nullable(Of Integer)

    <DataMember()>
    Public Property TrialAllocationName As String

    <DataMember()>
    Public Property FundID As Nullable(Of Integer)

    <DataMember()>
    Public Property StateAllocation As Nullable(Of Decimal)

#End Region

#Region " Public methods for saving and retrieving data "

    Public Shared Function GetCaseloadAssignmentValue(StateAgencyID As Integer, FiscalYearID As Integer, TrialAllocationName As String) As Tuple(Of Integer, Nullable(Of Decimal), Nullable(Of Integer))
        Dim CaseloadTrialAssignment = DataServicesFactory.GetFinanceDataService().GetCaseloadTrialStateAgency(StateAgencyID, FiscalYearID, TrialAllocationName)
        If CaseloadTrialAssignment IsNot Nothing Then
            ' Tuple order is caseload amount, state allocation, fund ID; the last two stay Nothing
            ' if the stored record has none.
            Return New Tuple(Of Integer, Nullable(Of Decimal), Nullable(Of Integer))(CaseloadTrialAssignment.CaseloadAmount, CaseloadTrialAssignment.StateAllocation, CaseloadTrialAssignment.FundID)
        End If
        ' With no matching record all three items are 0 rather than Nothing, so callers see the
        ' same result as a stored record of zeros.
        Return New Tuple(Of Integer, Nullable(Of Decimal), Nullable(Of Integer))(0, New Nullable(Of Decimal)(0), New Nullable(Of Integer)(0))
    End Function

    Public Shared Sub Save(Caseload As CaseloadTrialStateAgency)
        DataServicesFactory.GetFinanceDataService().SaveCaseloadTrialStateAgency(Caseload)
    End Sub


#End Region
End Class
