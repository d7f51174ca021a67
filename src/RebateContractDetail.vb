' Describes one rebate amount within a rebate contract, tied to a food subcategory and UPC, with
' optional wholesale amount, package size and algorithm. Read-only properties derive the algorithm
' and a date string. GetRebateAmount asks the food data service for an amount per state agency and
' participation month.
Option Explicit On
Option Strict On

Imports System.Runtime.Serialization

Public Class RebateContractDetail
    Inherits ModelBase

    <DataMember()>
    Public Property RebateContractID As Integer
    <DataMember()>
    Public Property FoodSubcategoryID As Integer
    <DataMember()>
    Public Property UPCID As Integer
    <DataMember()>
    Public Property RebateAmount As Decimal
    <DataMember()>
    Public Property WholeSaleAmount As Decimal?
    <DataMember()>
    Public Property EffectiveStartDate As Date
    <DataMember()>
    Public Property AlgorithmID As Integer?
    <DataMember()>
    Public Property PackageSize As Decimal?

    Public ReadOnly Property Algorithm() As Algorithm
        Get
            ' Resolved on each read, not cached; no ID or an ID of 0 gives Nothing.
            If AlgorithmID.HasValue AndAlso AlgorithmID.Value <> 0 Then
                Return Algorithm.GetByID(AlgorithmID.Value)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Property ContractEndDate As Date
    Public Property ContractName As String

    Public ReadOnly Property EffectiveStartDateToString As String
        Get
            ' Comparing with Nothing means comparing with the default Date, so an unset date
            ' yields Nothing rather than a formatted minimum date.
            If EffectiveStartDate <> Nothing Then
                Return EffectiveStartDate.ToShortDateString
            End If
            Return Nothing

        End Get
    End Property
#Region "Methods"
    Public Shared Function GetRebateAmount(stateAgencyID As Integer, participationMonthID As Integer) As Decimal
        Dim _service = DataServicesFactory.GetFoodDataService()
        Return _service.GetRebateAmountByParticipationMonth(stateAgencyID, participationMonthID)
    End Function

    Public Overrides Function ToString() As String
        Return MyBase.ToString() & " " & ID
    End Function
#End Region
End Class
