Imports System.Runtime.Serialization

<DataContract()>
Public Class CardDeactivation
    Inherits ModelBase

    <DataMember()>
    Public Property InventoryTransaction As InventoryTransaction

    <DataMember()>
    Property CardIssuance As CardIssuance
    ''' <summary>
    ''' Family has no DataMember, so it is not sent across the service boundary.
    ''' DeactivateIDCard reads Family.ClinicID, so Family must be set on this instance before
    ''' that call.
    ''' </summary>
    Public Property Family As Family

    <DataMember()>
    Property FosterIndividual As Individual

    Private _MockParticipantID As Nullable(Of Integer)
    <DataMember()>
    Public Property MockParticipantID As Nullable(Of Integer)
        Get
            Return _MockParticipantID
        End Get
        Set(value As Nullable(Of Integer))
            _MockParticipantID = value
        End Set
    End Property

    Private m_DeactivateReason As Lookup.DeactivateReason
    <DataMember()>
    Public Property DeactivateReason As Lookup.DeactivateReason
        Get
            If m_DeactivateReason Is Nothing AndAlso lkDeactivateReasonID <> 0 Then
                ' A reason ID of 0 means no reason is set. A nonzero ID is resolved once from
                ' the configured reasons. Single throws if that ID matches no entry or more
                ' than one.
                m_DeactivateReason = (From _Item In Configuration.Current.DeactivateReason Where _Item.ID = lkDeactivateReasonID).Single()
            End If
            Return m_DeactivateReason
        End Get
        Set(value As Lookup.DeactivateReason)
            ' Keeps lkDeactivateReasonID in step with the object, so clearing the reason also
            ' resets the ID to 0.
            m_DeactivateReason = value
            If value Is Nothing Then
                lkDeactivateReasonID = 0
            Else
                lkDeactivateReasonID = value.ID
            End If
        End Set
    End Property

    Dim m_CardHolderName As String
    ''' <summary>
    ''' Not a DataMember, so it is worked out from CardIssuance each time it is read and is
    ''' never serialized.
    ''' </summary>
    Public ReadOnly Property CardHolderName As String
        Get
            ' Get Family Id and FamilyMember ID and get the name
            If CardIssuance Is Nothing Then Return ""
            ' A family card shows the caretaker's name, or the proxy's name when there is no
            ' caretaker. The two parts are joined with two spaces. A card with no FamilyID
            ' shows the foster individual's full name.
            If CardIssuance.FamilyID.HasValue Then
                If CardIssuance.ParentGuardianCareTaker Is Nothing Then
                    m_CardHolderName = String.Concat(CardIssuance.Proxy.FirstName, "  ", CardIssuance.Proxy.LastName)
                Else
                    m_CardHolderName = String.Concat(CardIssuance.ParentGuardianCareTaker.FirstName, "  ", CardIssuance.ParentGuardianCareTaker.LastName)
                End If
            Else
                m_CardHolderName = CardIssuance.FosterIndividual.FullName
            End If

            Return m_CardHolderName
        End Get
    End Property


    <DataMember()>
    Public Overridable Property InventoryTransactionID As Integer
    <DataMember()>
    Public Overridable Property CardIssuanceID As Integer
    <DataMember()>
    Public Overridable Property lkDeactivateReasonID As Integer


    <DataMember()>
    Public Overridable Property CardNumberAsReturnedByEBTSystem As String
    <DataMember()>
    Public Overridable Property FamilyID As Integer?
    <DataMember()>
    Public Overridable Property FosterIndividualID As Integer?

    ''' <summary>
    ''' Check if Deactivate Reason is On Hold
    ''' </summary>
    Public Function IsOnHold() As Boolean
        ' Checks the stored ID rather than the DeactivateReason object, so it works on a
        ' deserialized instance that was never given the object.
        Return SystemConfiguration.Current.EBTOnHoldDeactivationReasonIDs().Contains(lkDeactivateReasonID)

    End Function
    ''' <summary>
    ''' Gets Document Deactivations for IDCards from the server for a particular family.
    ''' </summary>
    ''' <param name="FamilyID">ID of the Family.</param>
    ''' <returns>List of ID Card Deactivation objects</returns>
    Public Function GetIDCardDeactivationsByFamily(ByVal FamilyID As Integer) As IList(Of CardDeactivation)
        ' The final False asks for history without disconnect dates.
        Return DataServicesFactory.GetInventoryDataservice().GetCardDeactivationsByFamily(FamilyID, ProductTypes.IDCard, If(Clinic.Current.IsEBTEnabled, True, False), False)

    End Function
    ''' <summary>
    ''' Gets Document Deactivations for IDCards from the server for a particular Foster Individual.
    ''' </summary>
    ''' <param name="IndividualID">ID of the foster Individual.</param>
    ''' <returns>List of ID Card Deactivation objects</returns>
    Public Function GetIDCardDeactivationsByFosterIndividualID(ByVal IndividualID As Integer) As IList(Of CardDeactivation)
        Return DataServicesFactory.GetInventoryDataservice().GetFosterCardDeactivations(IndividualID, ProductTypes.IDCard, If(Clinic.Current.IsEBTEnabled, True, False), False)
    End Function

    ''' <summary>
    ''' Deactivates ID Card by deactivating it in inventory.
    ''' </summary>
    ''' <param name="CardIssuance">Card Issuance Object containing the details of the card deactivated.</param>
    ''' <param name="IsFoster">If deactivated for a foster child.</param>
    ''' <param name="FosterIndividual">If Deactivated for a foster child, the details of the foster child.</param>
    ''' <returns>Document Deactivation Object.</returns>
    Public Function DeactivateIDCard(ByVal CardIssuance As CardIssuance,
                                          ByVal IsFoster As Boolean,
                                          ByVal FosterIndividual As Individual) As CardDeactivation

        ' Reloads the issuing transaction by ID to get its ItemID. This replaces this
        ' instance's InventoryTransaction property.
        InventoryTransaction = DataServicesFactory.GetInventoryDataservice().GetInventoryTransaction(CardIssuance.InventoryTransaction.ID)
        Dim Item As Item = DataServicesFactory.GetInventoryDataservice().GetItem(InventoryTransaction.ItemID)
        Dim OObjWarehouse As New Warehouse()
        ' The warehouse is chosen from this instance's Family, even for a foster card.
        OObjWarehouse.ID = DataServicesFactory.GetInventoryDataservice().GetWareHouseIDByClinicID(Family.ClinicID)
        ' From here on, InventoryTransaction holds the deactivation transaction returned by
        ' the warehouse, not the issuing one.
        InventoryTransaction = OObjWarehouse.DeactivateIDCard(Item.ID)
        Dim objCardDeactivation As New CardDeactivation
        If IsFoster Then
            objCardDeactivation = DataServicesFactory.GetInventoryDataservice().SaveFosterCardDeactivation(FosterIndividual.ID,
                                                                               CardIssuance.ID,
                                                                               InventoryTransaction.ID,
                                                                               lkDeactivateReasonID)
        Else
            ' Uses this instance's FamilyID and lkDeactivateReasonID, not parameters.
            ' FamilyID.Value throws when FamilyID has no value.
            objCardDeactivation = DataServicesFactory.GetInventoryDataservice().SaveCardDeactivation(FamilyID.Value,
                                                                        CardIssuance.ID,
                                                                        InventoryTransaction.ID,
                                                                        lkDeactivateReasonID)
        End If
        ' Attaches the transaction, item and issuance already loaded here, so the caller gets
        ' them without fetching again.
        objCardDeactivation.InventoryTransaction = InventoryTransaction
        objCardDeactivation.InventoryTransaction.Item = Item
        objCardDeactivation.CardIssuance = CardIssuance
        Return objCardDeactivation

    End Function

#Region "EBTCards"
    ''' <summary>
    ''' Gets the EBT card deactivation history of a family.
    ''' </summary>
    ''' <param name="FamilyID">Family ID</param>
    ''' <param name="IsDisconnected">Pass True in case of disconnect date to be captured for Family Member.</param>
    Public Function GetEBTDeactivationHistory(ByVal FamilyID As Integer, ByVal IsDisconnected As Boolean) As List(Of CardDeactivation)
        Return DataServicesFactory.GetInventoryDataservice().GetCardDeactivationsByFamily(FamilyID, ProductTypes.EBTCard, If(Clinic.Current.IsEBTEnabled, True, False), IsDisconnected)

    End Function
    ''' <summary>
    ''' Gets the EBT card deactivation history of a Foster Child.
    ''' </summary>
    ''' <param name="IndividualID">Individual ID of the foster child</param>
    ''' <param name="IsDisconnected">Pass true when disconnect date captured for foster child</param>
    Public Function GetFosterEBTDeactivationHistory(ByVal IndividualID As Integer, ByVal IsDisconnected As Boolean) As IList(Of CardDeactivation)
        Return DataServicesFactory.GetInventoryDataservice().GetFosterCardDeactivations(IndividualID, ProductTypes.EBTCard, If(Clinic.Current.IsEBTEnabled, True, False), IsDisconnected)
    End Function

    ''' <summary>
    ''' DeActivates EBT card for the family.
    ''' </summary>
    ''' <param name="CardIssuance">The card that is being deactivated.</param>
    ''' <param name="DeactivateReasonID">Deactivate Reason</param>
    ''' <param name="FamilyID">FamilyID. For foster family, pass FamilyID = 0. In foster family, a separate EBT number is issued for the child.</param>
    ''' <returns>Card Deactivation for the card deactivated.</returns>
    Public Function DeactivateEBTCard(ByVal CardIssuance As CardIssuance, ByVal DeactivateReasonID As Integer, ByVal FamilyID As Integer, ByVal IsFoster As Boolean, ByVal FosterIndividual As Individual) As CardDeactivation

        ' Unlike DeactivateIDCard, this method takes the family and reason as parameters. It
        ' still overwrites this instance's InventoryTransaction.
        InventoryTransaction = DataServicesFactory.GetInventoryDataservice().GetInventoryTransaction(CardIssuance.InventoryTransaction.ID)
        Dim Item As Item = DataServicesFactory.GetInventoryDataservice().GetItem(InventoryTransaction.ItemID)
        Dim OObjWarehouse As New Warehouse()
        ' The warehouse comes from the clinic of the family loaded by FamilyID.
        OObjWarehouse.ID = DataServicesFactory.GetInventoryDataservice().GetWareHouseIDByClinicID(Tormevo.Model.Family.GetFamily(FamilyID).ClinicID)
        InventoryTransaction = OObjWarehouse.DeactivateIDCard(Item.ID)
        Dim objCardDeactivation As CardDeactivation = Nothing
        ' Returns Nothing when the warehouse gives back no transaction or no issuance was
        ' passed. It also returns Nothing for a foster card with no FosterIndividual. Callers
        ' must handle Nothing.
        If InventoryTransaction IsNot Nothing And CardIssuance IsNot Nothing Then
            If IsFoster Then
                If FosterIndividual IsNot Nothing Then
                    objCardDeactivation = DataServicesFactory.GetInventoryDataservice().SaveFosterCardDeactivation(FosterIndividual.ID, CardIssuance.ID, InventoryTransaction.ID, DeactivateReasonID)
                End If
            Else
                objCardDeactivation = DataServicesFactory.GetInventoryDataservice().SaveCardDeactivation(FamilyID, CardIssuance.ID, InventoryTransaction.ID, DeactivateReasonID)
            End If
        End If
        Return objCardDeactivation

    End Function

#End Region
End Class
