' Holds one local agency's share of a fund allocation as both a stored amount and a calculated
' amount. The agency object is looked up on demand from Clinic's list of all local agencies. Copy
' returns a detached duplicate with the agency and both amounts but no ID or FundAllocationID.
Imports System.Runtime.Serialization

Public Class FundAllocationDetail
    Inherits ModelBase

#Region "Class Properties"

#Region "Primitives"

    <DataMember()>
    Public Property FundAllocationID As Integer

    <DataMember()>
    Public Property LocalAgencyID As Integer

    <DataMember()>
    Public Property AllocationAmount As Decimal

    <DataMember()>
    Public Property CalculatedAllocationAmount As Decimal

#End Region

#Region "Complex Properties"

    Public Property LocalAgency As LocalAgency
        Get
            ' When LocalAgencyID is 0 no lookup is made. SingleOrDefault returns Nothing when no
            ' agency matches and throws when several share the ID. A miss is not cached, so the
            ' lookup repeats on every read.
            If m_LocalAgency Is Nothing AndAlso (Me.LocalAgencyID <> Nothing) Then
                m_LocalAgency = Clinic.GetAllLocalAgencies().SingleOrDefault(Function(_Item) _Item.ID = Me.LocalAgencyID)
                Return m_LocalAgency
            Else
                Return m_LocalAgency
            End If
        End Get
        Set(ByVal value As LocalAgency)
            If value IsNot Nothing Then
                m_LocalAgency = value
                LocalAgencyID = value.ID
            End If
        End Set
    End Property
    Private m_LocalAgency As LocalAgency

#End Region

#End Region

    Public Function Copy() As FundAllocationDetail
        Return New FundAllocationDetail With {.LocalAgencyID = Me.LocalAgencyID, .AllocationAmount = Me.AllocationAmount, .CalculatedAllocationAmount = Me.CalculatedAllocationAmount}
    End Function

#Region "Class Methods"

    Public Shared Function GetLatestFundAllocation(localAgencyID As Integer, fundID As Integer, fiscalYearID As Integer) As Decimal
        Return DataServicesFactory.GetFinanceDataService().GetLocalAgencyLatestFundAllocation(localAgencyID, fundID, fiscalYearID)
    End Function

#End Region

End Class
