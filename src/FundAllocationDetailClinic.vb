' Plain record of how much of one fund allocation goes to one clinic. It keeps an entered
' AllocationAmount beside a CalculatedAllocationAmount so both travel together.
Imports System.Runtime.Serialization

Public Class FundAllocationDetailClinic
    Inherits ModelBase

    ''' <summary>
    ''' Together with ClinicID, this names the allocation and the clinic that the amounts below
    ''' belong to.
    ''' </summary>
    <DataMember>
    Public Property FundAllocationID() As Integer
        Get
            Return _FundAllocationID
        End Get
        Set(value As Integer)
            _FundAllocationID = value
        End Set
    End Property
    Private _FundAllocationID As Integer

    <DataMember>
    Public Property ClinicID() As Integer
        Get
            Return _ClinicID
        End Get
        Set(value As Integer)
            _ClinicID = value
        End Set
    End Property
    Private _ClinicID As Integer

    ''' <summary>
    ''' Held apart from CalculatedAllocationAmount, so setting one never changes the other. Nothing
    ''' here checks that the two agree.
    ''' </summary>
    <DataMember>
    Public Property AllocationAmount() As Decimal
        Get
            Return _AllocationAmount
        End Get
        Set(value As Decimal)
            _AllocationAmount = value
        End Set
    End Property
    Private _AllocationAmount As Decimal

    <DataMember>
    Public Property CalculatedAllocationAmount() As Decimal
        Get
            Return _CalculatedAllocationAmount
        End Get
        Set(value As Decimal)
            _CalculatedAllocationAmount = value
        End Set
    End Property
    Private _CalculatedAllocationAmount As Decimal

End Class
