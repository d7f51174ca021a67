Imports System.Runtime.Serialization

''' <summary>
''' This class is responsible for measuring the Caseload performance on a grant trial allocation level. 
''' </summary>
<DataContract()>
Public Class CaseloadTrialAllocation
    Inherits ModelBase

#Region "Constructors"

    ''' <summary>
    ''' Create a new Caseload Trial Allocation
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' The Name of the Agency
    ''' </summary>
    <DataMember()>
    Public Property AgencyName() As String
        Get
            Return _AgencyName
        End Get
        Set(value As String)
            _AgencyName = value
        End Set
    End Property
    Private _AgencyName As String

    ''' <summary>
    ''' The FiscalYear for this allocation 
    ''' </summary>
    <DataMember()>
    Public Property FiscalYear() As String
        Get
            Return _FiscalYear
        End Get
        Set(value As String)
            _FiscalYear = value
        End Set
    End Property
    Private _FiscalYear As String

    ''' <summary>
    ''' The Name of the allocation (major or trial)
    ''' </summary>
    <DataMember()>
    Public Property TrialAllocationName() As String
        Get
            Return _TrialAllocationName
        End Get
        Set(value As String)
            _TrialAllocationName = value
        End Set
    End Property
    Private _TrialAllocationName As String

    ''' <summary>
    ''' ID of the State Agency
    ''' </summary>
    <DataMember()>
    Public Property StateAgencyID() As Integer
        Get
            Return _StateAgencyID
        End Get
        Set(value As Integer)
            _StateAgencyID = value
        End Set
    End Property
    Private _StateAgencyID As Integer

    ''' <summary>
    ''' ID of the Data Agency (Only really applicable at the Projection level)
    ''' </summary>
    <DataMember()>
    Public Property LocalAgencyID() As Integer
        Get
            Return _LocalAgencyID
        End Get
        Set(value As Integer)
            _LocalAgencyID = value
        End Set
    End Property
    Private _LocalAgencyID As Integer

    ''' <summary>
    ''' ID of the Fiscal Year
    ''' </summary>
    <DataMember()>
    Public Property FiscalYearID() As Integer
        Get
            Return _FiscalYearID
        End Get
        Set(value As Integer)
            _FiscalYearID = value
        End Set
    End Property
    Private _FiscalYearID As Integer

    ''' <summary>
    ''' Boolean indicating whether the allocation is for the State or a Local ("Data") Agency
    ''' </summary>
    <DataMember()>
    Public Property IsStateAllocation() As Boolean
        Get
            Return _IsStateAllocation
        End Get
        Set(value As Boolean)
            _IsStateAllocation = value
        End Set
    End Property
    Private _IsStateAllocation As Boolean

#End Region

#Region "Methods"

    ''' <summary>
    ''' Get all Trial Allocations held by the State Agency in all fiscal years
    ''' </summary>
    ''' <param name="StateAgencyID"></param>
    ''' <returns></returns>
    Public Shared Function GetAllTrialAllocations(StateAgencyID As Integer) As List(Of CaseloadTrialAllocation)
        ' The list comes straight from the finance data service for this state agency across
        ' every fiscal year. No filtering or sorting is done here.
        Return DataServicesFactory.GetFinanceDataService.GetAllTrialAllocations(StateAgencyID)
    End Function

#End Region


End Class
