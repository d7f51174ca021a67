' Models an EBT void: a header naming the family or foster child, the clinic, the participation
' month and the use dates, plus detail lines of food subcategory and quantity. Four shared
' factories build an unsaved void from either aggregated food issuances or food instrument
' details. Each factory sets exactly one of FamilyID and FosterIndividualID. AddOrUpdate saves the
' header and details in one service call, then writes the returned detail IDs back by position.
' CopyTo clones a void's header and lines into another instance, and the shared queries read saved
' voids and the current month's voided details.
Option Explicit On

Imports System
Imports Tormevo.Utilities.Interfaces
Imports Tormevo.Utilities.Services
Imports System.Collections.Generic
Imports Tormevo.Utilities.Functions
Imports Tormevo.Utilities.Messages
Imports Tormevo.Utilities.Enums
Imports System.Runtime.Serialization
Imports System.Linq

Partial Public Class EBTVoid
    Inherits ModelBase

#Region "Properties"
    <DataMember()>
    Public Property ParticipationMonthID As Integer

    ''' <summary>
    ''' Nullable so a void can belong to either a family or a foster child; the factories leave the
    ''' other owner Nothing.
    ''' </summary>
    <DataMember>
    Public Property FamilyID As Integer?

    <DataMember>
    Public Property FosterIndividualID As Integer?

    <DataMember()>
    Public Property ClinicID As Integer

    ''' <summary>
    ''' Stamped from TormevoDateTime.Now when a factory method builds the void, not when it is
    ''' saved.
    ''' </summary>
    <DataMember()>
    Public Property PrintDate As Date

    <DataMember()>
    Public Property FirstUseDate As Date

    <DataMember()>
    Public Property LastUseDate As Date

    Public Property FamilyWicID As String

    Private m_EBTVoidDetails As List(Of EBTVoidDetail)
    ''' <summary>
    ''' The getter creates an empty list on first read, even after a setter assigned Nothing. That
    ''' lets callers and the loops below add to or count details without a null check.
    ''' </summary>
    <DataMember()>
    Public Property EBTVoidDetails As List(Of EBTVoidDetail)
        Get
            If m_EBTVoidDetails Is Nothing Then
                m_EBTVoidDetails = New List(Of EBTVoidDetail)
            End If
            Return m_EBTVoidDetails
        End Get
        Set(ByVal value As List(Of EBTVoidDetail))
            m_EBTVoidDetails = value
        End Set
    End Property
#End Region

#Region "Methods"
    Public Sub AddOrUpdate()
        ' The service fills this list with the keys of the saved detail rows.
        Dim idList = New List(Of Integer)()
        ID = DataServicesFactory.GetFoodDataService().AddOrUpdateEBTVoid(Me, idList)
        ' IDs are matched to details by index, so idList must follow the same order as
        ' EBTVoidDetails and be at least as long, or the indexer throws. Example: details [milk,
        ' cereal] with idList [41, 42] give milk ID 41 and cereal ID 42.
        For idx As Integer = 0 To EBTVoidDetails.Count - 1
            EBTVoidDetails(idx).ID = idList(idx)
        Next
    End Sub

    ''' <summary>
    ''' Builds an unsaved void for a family with one detail per aggregation, in list order. Each
    ''' detail's ID and EBTVoidID stay zero until AddOrUpdate.
    ''' </summary>
    Public Shared Function CreateEBTVoid(FamilyID As Integer, ClinicID As Integer,
                                         FirstUseDate As Date, LastUseDate As Date, ParticipationMonthID As Integer, FoodAggregationList As List(Of FoodIssuanceAggregation)) As EBTVoid
        Dim result As New EBTVoid With {.FamilyID = FamilyID, .ClinicID = ClinicID, .PrintDate = TormevoDateTime.Now, .FirstUseDate = FirstUseDate,
            .LastUseDate = LastUseDate, .ParticipationMonthID = ParticipationMonthID}
        result.EBTVoidDetails = New List(Of EBTVoidDetail)

        For Each item As FoodIssuanceAggregation In FoodAggregationList
            result.EBTVoidDetails.Add(New EBTVoidDetail() With {.FoodSubcategoryID = item.FoodSubCategory.ID, .Quantity = item.Quantity})
        Next item
        Return result
    End Function

    ''' <summary>
    ''' Same as the family version, except the owner is the foster individual and FamilyID stays
    ''' Nothing.
    ''' </summary>
    Public Shared Function CreateEBTVoidForFosterChild(FosterIndividualID As Integer, ClinicID As Integer,
                                         FirstUseDate As Date, LastUseDate As Date, ParticipationMonthID As Integer, FoodAggregationList As List(Of FoodIssuanceAggregation)) As EBTVoid
        Dim result As New EBTVoid With {.FosterIndividualID = FosterIndividualID, .ClinicID = ClinicID, .PrintDate = TormevoDateTime.Now, .FirstUseDate = FirstUseDate,
            .LastUseDate = LastUseDate, .ParticipationMonthID = ParticipationMonthID}
        result.EBTVoidDetails = New List(Of EBTVoidDetail)

        For Each item As FoodIssuanceAggregation In FoodAggregationList
            result.EBTVoidDetails.Add(New EBTVoidDetail() With {.FoodSubcategoryID = item.FoodSubCategory.ID, .Quantity = item.Quantity})
        Next item
        Return result
    End Function

    ''' <summary>
    ''' Overload that takes food instrument details instead of aggregations; each one contributes
    ''' its subcategory ID and quantity.
    ''' </summary>
    Public Shared Function CreateEBTVoid(FamilyID As Integer, ClinicID As Integer,
                                         FirstUseDate As Date, LastUseDate As Date, ParticipationMonthID As Integer, FoodInstrumentDetails As List(Of FoodInstrumentDetail)) As EBTVoid
        Dim result As New EBTVoid With {.FamilyID = FamilyID, .ClinicID = ClinicID, .PrintDate = TormevoDateTime.Now, .FirstUseDate = FirstUseDate,
            .LastUseDate = LastUseDate, .ParticipationMonthID = ParticipationMonthID}
        result.EBTVoidDetails = New List(Of EBTVoidDetail)

        For Each fIDetail As FoodInstrumentDetail In FoodInstrumentDetails
            result.EBTVoidDetails.Add(New EBTVoidDetail() With {.FoodSubcategoryID = fIDetail.FoodSubcategory.ID, .Quantity = fIDetail.Quantity})
        Next fIDetail
        Return result
    End Function

    Public Shared Function CreateEBTVoidForFosterChild(FosterIndividualID As Integer, ClinicID As Integer,
                                         FirstUseDate As Date, LastUseDate As Date, ParticipationMonthID As Integer, FoodInstrumentDetails As List(Of FoodInstrumentDetail)) As EBTVoid
        Dim result As New EBTVoid With {.FosterIndividualID = FosterIndividualID, .ClinicID = ClinicID, .PrintDate = TormevoDateTime.Now, .FirstUseDate = FirstUseDate,
            .LastUseDate = LastUseDate, .ParticipationMonthID = ParticipationMonthID}
        result.EBTVoidDetails = New List(Of EBTVoidDetail)

        For Each fIDetail As FoodInstrumentDetail In FoodInstrumentDetails
            result.EBTVoidDetails.Add(New EBTVoidDetail() With {.FoodSubcategoryID = fIDetail.FoodSubcategory.ID, .Quantity = fIDetail.Quantity})
        Next fIDetail
        Return result
    End Function

    ''' <summary>
    ''' Copies every header field except ID and FamilyWicID. It then replaces the target's detail
    ''' list with new EBTVoidDetail objects holding only subcategory and quantity, so the copy
    ''' shares no detail objects with the source and its details have zero IDs.
    ''' </summary>
    Public Sub CopyTo(ByRef ebtVoid As EBTVoid)
        With ebtVoid
            .FamilyID = FamilyID
            .FosterIndividualID = FosterIndividualID
            .ClinicID = ClinicID
            .PrintDate = PrintDate
            .FirstUseDate = FirstUseDate
            .LastUseDate = LastUseDate
            .ParticipationMonthID = ParticipationMonthID
        End With
        ebtVoid.EBTVoidDetails = New List(Of EBTVoidDetail)
        For Each item As EBTVoidDetail In EBTVoidDetails
            Dim novo As New EBTVoidDetail() With {.FoodSubcategoryID = item.FoodSubcategoryID, .Quantity = item.Quantity}
            ebtVoid.EBTVoidDetails.Add(novo)
        Next

    End Sub

    Public Shared Function GetEBTVoidbyId(id As Integer) As EBTVoid
        Return DataServicesFactory.GetFoodDataService.GetEBTVoidbyId(id)
    End Function

    Public Shared Function GetCurrentMonthVoidedDetailsForFamily(FamilyID As Integer, IndividualID As Integer) As List(Of EBTVoidDetail)
        Return DataServicesFactory.GetFoodDataService().GetCurrentMonthVoidedDetails(FamilyID, IndividualID)
    End Function

    Public Shared Function GetCurrentMonthVoidedDetailsForFosterChild(FosterIndividualID As Integer) As List(Of EBTVoidDetail)
        ' Reuses the family query with a family ID of 0 and the foster individual passed in the
        ' individual slot.
        Return DataServicesFactory.GetFoodDataService().GetCurrentMonthVoidedDetails(0, FosterIndividualID)
    End Function

#End Region

End Class

''' <summary>
''' One line of a void: a food subcategory and its quantity, linked to the owning void through
''' EBTVoidID.
''' </summary>
Public Class EBTVoidDetail
    Inherits ModelBase

#Region "Properties"

    <DataMember()>
    Public Overridable Property EBTVoidID As Integer

    <DataMember()>
    Public Overridable Property FoodSubcategoryID As Integer

    ''' <summary>
    ''' Decimal, so fractional quantities are kept as given.
    ''' </summary>
    <DataMember()>
    Public Overridable Property Quantity As Decimal

#End Region

End Class
