' Looks up and records deactivations of farmers market ID cards and EBT cards. The history methods
' hand a family or foster individual ID to the inventory data service, together with a product
' type, the clinic's EBT flag and a disconnected flag. Both deactivate methods follow the same
' path. They reload the issuance's inventory transaction and read its item. They find the
' warehouse for the family's clinic and let that warehouse produce a deactivation transaction.
' They then save a deactivation record against either the foster individual or the family. The ID
' card path reads the family and the reason from instance state, so those must be set first; the
' EBT path takes both as parameters.
Imports System.Runtime.Serialization

Partial Public Class FarmersMarketCardDeactivation
    Inherits ModelBase


    <DataMember()>
    Public Overridable Property InventoryTransactionID As Int32
    <DataMember()>
    Public Overridable Property CardIssuanceID As Int32
    <DataMember()>
    Public Overridable Property lkDeactivateReasonID As Int32
    <DataMember()>
    Public Overridable Property CardNumberAsReturnedByEBTSystem As String
    <DataMember()>
    Public Overridable Property FamilyID As Nullable(Of Int32)
    <DataMember()>
    Public Overridable Property FosterIndividualID As Nullable(Of Int32)

    Private _MockParticipantID As Int32?
    <DataMember()>
    Public Property MockParticipantID As Int32?
        Get
            Return _MockParticipantID
        End Get
        Set(ByVal value As Int32?)
            _MockParticipantID = value
        End Set
    End Property

    Public Function GetIDCardDeactivationsByFamily(ByVal FamilyID As Int32) As IList(Of FarmersMarketCardDeactivation)

        ' If(..., False) treats an unknown EBT setting as disabled. ID card history passes IDCard
        ' and never asks for disconnected records, while the EBT history below passes EBTCard to the
        ' same calls.
        Return DataServicesFactory.GetInventoryDataservice().GetFarmersMarketCardDeactivationsByFamily(FamilyID, ProductTypes.IDCard, If(Clinic.Current.IsEBTEnabled, False), False)

    End Function

    ''' <summary>
    ''' This is the foster counterpart of the family query above, and it likewise never asks for
    ''' disconnected records.
    ''' </summary>
    Public Function GetIDCardDeactivationsByFosterIndividualID(ByVal IndividualID As Int32) As IList(Of FarmersMarketCardDeactivation)

        Return DataServicesFactory.GetInventoryDataservice().GetFarmersMarketFosterCardDeactivations(IndividualID, ProductTypes.IDCard, If(Clinic.Current.IsEBTEnabled, False), False)

    End Function

    ''' <summary>
    ''' Preconditions: Family must be set for its ClinicID. FamilyID must have a value unless
    ''' IsFoster is true. lkDeactivateReasonID supplies the saved reason.
    ''' </summary>
    Public Function DeactivateIDCard(ByVal CardIssuance As FarmersMarketCardIssuance, ByVal IsFoster As Boolean, ByVal FosterIndividual As Individual) As FarmersMarketCardDeactivation
        ' Fetches the transaction again by the issuance's transaction ID, so the item ID comes
        ' from the data service.
        Me.InventoryTransaction = DataServicesFactory.GetInventoryDataservice.GetInventoryTransaction(CardIssuance.InventoryTransaction.ID)
        Dim Item As Item = DataServicesFactory.GetInventoryDataservice.GetItem(Me.InventoryTransaction.ItemID)

        Dim Warehouse As New Warehouse
        Warehouse.ID = DataServicesFactory.GetInventoryDataservice.GetWareHouseIDByClinicID(Me.Family.ClinicID)
        ' Replaces the loaded transaction with the one the warehouse returns. From here on,
        ' Me.InventoryTransaction.ID is the ID that gets saved, not the issuance's original ID.
        Me.InventoryTransaction = Warehouse.DeactivateIDCard(Item.ID)

        Dim FarmersMarketCardDeactivation As New FarmersMarketCardDeactivation
        ' A foster save uses FosterIndividual.ID. A family save calls FamilyID.Value, which throws
        ' if FamilyID is Nothing.
        If IsFoster Then
            FarmersMarketCardDeactivation = _
            DataServicesFactory.GetInventoryDataservice.SaveFarmersMarketFosterCardDeactivation(FosterIndividual.ID, _
                                                                            CardIssuance.ID, _
                                                                            Me.InventoryTransaction.ID, _
                                                                            Me.lkDeactivateReasonID)
        Else
            FarmersMarketCardDeactivation = _
            DataServicesFactory.GetInventoryDataservice.SaveFarmersMarketCardDeactivation(Me.FamilyID.Value, _
                                                                            CardIssuance.ID, _
                                                                            Me.InventoryTransaction.ID, _
                                                                            Me.lkDeactivateReasonID)
        End If
        ' Attaches the transaction, the item and the issuance to the saved record, so callers get
        ' a filled object without another lookup.
        FarmersMarketCardDeactivation.InventoryTransaction = Me.InventoryTransaction
        FarmersMarketCardDeactivation.InventoryTransaction.Item = Item
        FarmersMarketCardDeactivation.CardIssuance = CardIssuance
        Return FarmersMarketCardDeactivation
    End Function

    'EBT ADDITIONS
    Public Function GetEBTDeactivationHistory(ByVal FamilyID As Int32, ByVal IsDisconnected As Boolean) As List(Of FarmersMarketCardDeactivation)
        ' Unlike the ID card history, this passes the caller's IsDisconnected flag through.
        Return DataServicesFactory.GetInventoryDataservice.GetFarmersMarketCardDeactivationsByFamily(FamilyID, ProductTypes.EBTCard, If(Clinic.Current.IsEBTEnabled, False), IsDisconnected)
    End Function

    Public Function GetFosterEBTDeactivationHistory(ByVal IndividualID As Int32, ByVal IsDisconnected As Boolean) As IList(Of FarmersMarketCardDeactivation)
        Return DataServicesFactory.GetInventoryDataservice.GetFarmersMarketFosterCardDeactivations(IndividualID, ProductTypes.EBTCard, If(Clinic.Current.IsEBTEnabled, False), IsDisconnected)
    End Function

    ''' <summary>
    ''' The family ID and the reason come in as arguments here. The family is loaded with
    ''' Family.GetFamily only to find its clinic.
    ''' </summary>
    Public Function DeactivateEBTCard(ByVal CardIssuance As FarmersMarketCardIssuance, ByVal DeactivateReasonID As Integer, ByVal FamilyID As Integer, ByVal IsFoster As Boolean, ByVal FosterIndividual As Individual) As FarmersMarketCardDeactivation
        Me.InventoryTransaction = DataServicesFactory.GetInventoryDataservice.GetInventoryTransaction(CardIssuance.InventoryTransaction.ID)
        Dim Item As Item = DataServicesFactory.GetInventoryDataservice.GetItem(Me.InventoryTransaction.ItemID)

        Dim Warehouse As New Warehouse
        Warehouse.ID = DataServicesFactory.GetInventoryDataservice.GetWareHouseIDByClinicID(Family.GetFamily(FamilyID).ClinicID)
        ' Uses the same warehouse deactivation step as the ID card path.
        Me.InventoryTransaction = Warehouse.DeactivateIDCard(Item.ID)

        ' Stays Nothing when the warehouse returns no transaction, when CardIssuance is Nothing,
        ' or when IsFoster is set without a FosterIndividual. Callers must check for Nothing.
        Dim FarmersMarketCardDeactivation As FarmersMarketCardDeactivation = Nothing
        If Not IsNothing(Me.InventoryTransaction) And Not IsNothing(CardIssuance) Then
            If IsFoster Then
                If Not IsNothing(FosterIndividual) Then
                    FarmersMarketCardDeactivation =
                    DataServicesFactory.GetInventoryDataservice.SaveFarmersMarketFosterCardDeactivation(FosterIndividual.ID,
                                                                                    CardIssuance.ID,
                                                                                    Me.InventoryTransaction.ID,
                                                                                    DeactivateReasonID)
                End If
            Else
                FarmersMarketCardDeactivation =
                DataServicesFactory.GetInventoryDataservice.SaveFarmersMarketCardDeactivation(FamilyID,
                                                                                CardIssuance.ID,
                                                                                Me.InventoryTransaction.ID,
                                                                                DeactivateReasonID)
            End If
        End If
        Return FarmersMarketCardDeactivation
    End Function
    'END ADDITIONS

End Class
