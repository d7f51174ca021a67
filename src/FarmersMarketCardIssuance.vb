' Represents one issuance of a farmers market card and the operations that create and query
' issuances. Each linked record is held both as an object and as an ID, and the
' InventoryTransaction getter loads its object from the ID on demand. IssueIDCard and
' IssueCardForMockParticipant build the card item and issue it from the clinic's warehouse. They
' store the resulting transaction on this instance, then pass the instance to the inventory data
' service to be saved. The shared members query issuances through the food, inventory and
' certification data services, pick the newest one, and map its stored IDs back to a family's
' guardian or proxy.
Imports System.Runtime.Serialization
Imports Tormevo.Framework

''' <summary>
''' With DataContract, only members marked DataMember are serialized; Family is not one of them, so
''' FamilyID is what travels with the object.
''' </summary>
<DataContract>
Public Class FarmersMarketCardIssuance
    Inherits ModelBase

    ''' <summary>
    ''' The InventoryTransaction, FosterIndividual, ParentGuardianCareTaker and Proxy setters also
    ''' update the matching ID field, while the Family setter leaves FamilyID untouched.
    ''' </summary>
    Private m_InventoryTransaction As InventoryTransaction
    Private m_Family As Family
    Private m_FosterIndividual As Individual
    Private m_ParentGuardianCareTaker As ParentGuardianCareTaker
    Private m_Proxy As Proxy
    Private m_CardHolderName As String
    Private m_InventoryTransactionID As Integer
    Private m_ParentGuardianCareTakerID As Integer?
    Private m_ProxyID As Integer?
    Private m_FamilyID As Integer?
    ''' <summary>
    ''' Set by IssueCardForMockParticipant when the card goes to a mock participant instead of a
    ''' family or foster individual.
    ''' </summary>
    Private m_MockParticipantID As Integer?
    Private m_FosterIndividualID As Integer?

#Region "Public Properties"
    <DataMember>
    Property InventoryTransaction As InventoryTransaction
        Get
            ' Loads the transaction from its ID the first time it is read and caches it; an ID of
            ' 0 or less means no link, so Nothing is returned.
            If (m_InventoryTransaction Is Nothing AndAlso m_InventoryTransactionID > 0) Then
                m_InventoryTransaction = InventoryTransaction.GetInventoryTransaction(m_InventoryTransactionID)
            End If
            Return m_InventoryTransaction
        End Get
        Set(value As InventoryTransaction)
            m_InventoryTransaction = value
            ' Assigning Nothing clears only the object and keeps the old ID, so the next Get loads
            ' that transaction again.
            If value IsNot Nothing Then
                m_InventoryTransactionID = value.ID
            End If
        End Set
    End Property


    ''' <summary>
    ''' Not tied to FamilyID; CardHolderName checks FamilyID, not this object.
    ''' </summary>
    Property Family As Family
        Get
            Return m_Family
        End Get
        Set(value As Family)
            m_Family = value
        End Set
    End Property

    <DataMember>
    Property FosterIndividual As Individual
        Get
            Return m_FosterIndividual
        End Get
        Set(value As Individual)
            m_FosterIndividual = value
            ' Goes through the FosterIndividualID property rather than the field, so an override
            ' of that property sees the change.
            If m_FosterIndividual IsNot Nothing Then
                FosterIndividualID = m_FosterIndividual.ID
            End If
        End Set
    End Property

    <DataMember>
    Property ParentGuardianCareTaker As ParentGuardianCareTaker
        Get
            Return m_ParentGuardianCareTaker
        End Get
        Set(value As ParentGuardianCareTaker)
            m_ParentGuardianCareTaker = value
            If m_ParentGuardianCareTaker IsNot Nothing Then
                ParentGuardianCareTakerID = m_ParentGuardianCareTaker.ID
            End If
        End Set
    End Property

    <DataMember>
    Property Proxy As Proxy
        Get
            Return m_Proxy
        End Get
        Set(value As Proxy)
            m_Proxy = value
            If m_Proxy IsNot Nothing Then
                ProxyID = m_Proxy.ID
            End If
        End Set
    End Property

    ''' <summary>
    ''' Worked out again on every read when there is a family or a foster individual, so any value
    ''' that was set is then replaced by the next Get.
    ''' </summary>
    Property CardHolderName As String
    Get
            ' With a family, the guardian's name is used, or the proxy's name when there is no
            ' guardian. Without a family, the foster individual's name is used when there is one. First and last
            ' names are joined by two spaces.
            If (FamilyID IsNot Nothing) Then
                If (ParentGuardianCareTaker Is Nothing) Then
                    m_CardHolderName = String.Concat(Proxy.FirstName, "  ", Proxy.LastName)
                Else
                    m_CardHolderName = String.Concat(ParentGuardianCareTaker.FirstName, "  ", ParentGuardianCareTaker.LastName)
                End If

            ElseIf FosterIndividual IsNot Nothing Then
                m_CardHolderName = FosterIndividual.FullName
            End If
            ' When there is neither a family ID nor a foster individual, whatever was last stored,
            ' by Set or an earlier Get, is returned.
            Return m_CardHolderName
        End Get
     Set(value As String)
            m_CardHolderName = value
        End Set
    End Property

#End Region

#Region "Public Virtual Properties"
    ''' <summary>
    ''' Setting this ID does not clear a cached InventoryTransaction object, so the getter keeps
    ''' returning the earlier one once loaded.
    ''' </summary>
    <DataMember>
    Overridable Property InventoryTransactionID As Integer
        Get
            Return m_InventoryTransactionID
        End Get
        Set(value As Integer)
            m_InventoryTransactionID = value
        End Set
    End Property

    <DataMember>
    Overridable Property ParentGuardianCareTakerID As Integer?
        Get
            Return m_ParentGuardianCareTakerID
        End Get
        Set(value As Integer?)
            m_ParentGuardianCareTakerID = value
        End Set
    End Property

    <DataMember>
    Overridable Property ProxyID As Integer?
        Get
            Return m_ProxyID
        End Get
        Set(value As Integer?)
            m_ProxyID = value
        End Set
    End Property

    <DataMember>
    Overridable Property FamilyID As Integer?
        Get
            Return m_FamilyID
        End Get
        Set(value As Integer?)
            m_FamilyID = value
        End Set
    End Property

    <DataMember>
    Overridable Property MockParticipantID As Integer?
        Get
            Return m_MockParticipantID
        End Get
        Set(value As Integer?)
            m_MockParticipantID = value
        End Set
    End Property

    <DataMember>
    Overridable Property FosterIndividualID As Integer?
        Get
            Return m_FosterIndividualID
        End Get
        Set(value As Integer?)
            m_FosterIndividualID = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Asks the inventory data service for the family's active ID card holders; the EBT flag passed
    ''' is the current clinic's IsEBTEnabled value, or False when there is no current clinic or the
    ''' value is unset.
    ''' </summary>
    Function GetCardIssuances(FamilyID As Integer) As IList(Of FarmersMarketCardIssuance)
        Return DataServicesFactory.GetInventoryDataservice().GetFarmersMarketActiveCardHolders(FamilyID, ProductTypes.IDCard, If(Clinic.Current IsNot Nothing, If(Clinic.Current.IsEBTEnabled IsNot Nothing, Clinic.Current.IsEBTEnabled.Value, False), False), False)
    End Function
    ''' <summary>
    ''' Same lookup as GetCardIssuances, but for a foster child keyed by individual ID.
    ''' </summary>
    Function GetFosterCardIssuances(IndividualID As Integer) As IList(Of FarmersMarketCardIssuance)
        Return DataServicesFactory.GetInventoryDataservice().GetFarmersMarketActiveFosterChildCardHolders(IndividualID, ProductTypes.IDCard, If(Clinic.Current IsNot Nothing, If(Clinic.Current.IsEBTEnabled IsNot Nothing, Clinic.Current.IsEBTEnabled.Value, False), False), False)
    End Function

    ''' <summary>
    ''' Issues an ID card with the given number and saves this instance as its issuance record,
    ''' returning Nothing when no ID card product exists. The saved record comes from the foster
    ''' save, keyed by the individual's ID, when IsFoster is True, and from the family save
    ''' otherwise.
    ''' </summary>
    Function IssueIDCard(CardNumber As String, _FamilyID As Integer, ClinicID As Integer, _Individual As Individual, IsFoster As Boolean) As FarmersMarketCardIssuance
        Dim P As New Product
        ' The first product of the ID card type supplies the item's name and product ID.
        P = Product.GetProducts(ProductTypes.IDCard).FirstOrDefault

        If (P IsNot Nothing) Then
            Dim W As New Warehouse
            ' The warehouse object only needs the ID of the clinic's warehouse for the inventory
            ' calls below.
            W.ID = DataServicesFactory.GetInventoryDataservice().GetWareHouseIDByClinicID(ClinicID)
            ' An existing item for this card number is reused; a new card number gets an item
            ' created, saved, and one unit added to the warehouse so the issue below has stock to
            ' draw from.
            Dim NewItem As Item = DataServicesFactory.GetInventoryDataservice().GetItemByProductType(CardNumber, ProductTypes.IDCard)
            If IsNothing(NewItem) Then
                NewItem = New Item() With {.Name = P.Name, .ProductID = P.ID, .WICSerialNumber = CardNumber}
                ' Save returns the new ID, which must be on the item before it is stocked and
                ' issued.
                NewItem.ID = NewItem.Save()
                W.AddItemToInventoryFromNoWhere(P.ID, NewItem.ID, 1)
            End If

            Dim _IndividualID As Integer
            ' With no individual, the Integer is assigned Nothing, which in Visual Basic makes it
            ' 0.
            If _Individual Is Nothing Then
                _IndividualID = Nothing
            Else
                _IndividualID = _Individual.ID
            End If

            ' One unit goes to the family and individual; the property setter stores the
            ' transaction and copies its ID into InventoryTransactionID.
            InventoryTransaction = W.IssueItemFromInventory(NewItem.ID, 1, _FamilyID, _IndividualID, Nothing, Nothing)
            ' Attaches the item actually used, whether found or newly created, to the returned
            ' transaction.
            InventoryTransaction.Item = NewItem
            InventoryTransactionID = InventoryTransaction.ID

            If IsFoster = True Then
                Return DataServicesFactory.GetInventoryDataservice().SaveFarmersMarketFosterCardIssuance(Me, _Individual.ID)
            Else
                Return DataServicesFactory.GetInventoryDataservice().SaveFarmersMarketCardIssuance(Me, _FamilyID)
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Issues a card of the given product type through the warehouse of the participant's clinic,
    ''' records the participant's ID, and saves the issuance without a family; returns Nothing when
    ''' no product of that type exists.
    ''' </summary>
    Function IssueCardForMockParticipant(CardNumber As String, MockParticipant As MockParticipant, ProductType As ProductTypes) As FarmersMarketCardIssuance
        Dim P As New Product
        P = Product.GetProducts(ProductType).FirstOrDefault

        If (P IsNot Nothing) Then
            Dim W As New Warehouse
            W.ID = DataServicesFactory.GetInventoryDataservice().GetWareHouseIDByClinicID(MockParticipant.ClinicID)
            ' Any product type other than IDCard is named as an EBT card when the item is saved.
            Dim ProductTypeName = If(ProductType = ProductTypes.IDCard, "ID Card", "EBT Card")
            If Not IsNothing(P) Then
                ' The item goes through SaveItem with no prior lookup by card number, unlike
                ' IssueIDCard, and is issued through the warehouse's IssueIDCard instead of
                ' IssueItemFromInventory.
                Dim NewItem As Item = DataServicesFactory.GetInventoryDataservice().SaveItem(P.ID, CardNumber, ProductTypeName)
                InventoryTransaction = W.IssueIDCard(NewItem.ID)
                InventoryTransactionID = InventoryTransaction.ID
                InventoryTransaction.Item = NewItem
                MockParticipantID = MockParticipant.ID
            End If
            Return DataServicesFactory.GetInventoryDataservice().SaveFarmersMarketCardIssuanceNoFamily(Me)
        Else
            Return Nothing
        End If


    End Function
    ''' <summary>
    ''' Both certification checks defer to the certification data service, one keyed by family and
    ''' the other by foster individual.
    ''' </summary>
    Shared Function CheckCertification(FamilyID As Integer) As Boolean
        Return DataServicesFactory.GetCertificationDataService().CheckCertificationForIDCardIssuance(FamilyID)
    End Function
    Shared Function CheckFosterChildCertification(IndividualID As Integer) As Boolean
        Return DataServicesFactory.GetCertificationDataService().CheckFosterCertificationForIDCardIssuance(IndividualID)
    End Function
    ''' <summary>
    ''' Checks the card number against the given product type through the inventory data service.
    ''' </summary>
    Public Shared Function IsCardNumberAlreadyUsed(CardNumber As String, ProductTypeID As Integer) As Boolean
        Return DataServicesFactory.GetInventoryDataservice().IsCardNumberAlreadyUsed(CardNumber, ProductTypeID)
    End Function

    ''' <summary>
    ''' Passes no MustBeActive value, so the newest issuance is returned whether or not it was
    ''' deactivated.
    ''' </summary>
    Shared Function GetLatestCardIssuance(response As EBTFarmersMarketCardIssuanceSearchResponse) As Tuple(Of String, FarmersMarketCardIssuance)
        Return GetLatestCardIssuance(response, Nothing)
    End Function

    ''' <summary>
    ''' Returns the newest issuance by CreatedDate, or Nothing when the response is missing or has
    ''' none; each result is a pair whose Item2 is the issuance.
    ''' </summary>
    Shared Function GetLatestCardIssuance(response As EBTFarmersMarketCardIssuanceSearchResponse, MustBeActive As Boolean?) As Tuple(Of String, FarmersMarketCardIssuance)
        If response Is Nothing OrElse response.HasCardIssuances = False Then
            Return Nothing
        End If

        ' MustBeActive is nullable, and a Nothing comparison counts as False, so only an explicit
        ' True filters. An issuance is kept if it has no deactivation or a deactivation whose
        ' reason is in the configured on-hold list. Example: newest A was deactivated for a reason
        ' outside that list and older B never was, so B is returned. With no deactivations at all,
        ' the plain branch gives the same result.
        If MustBeActive = True AndAlso response.HasCardDeactivations Then
            Return (From ci In response.CardIssuances
                    Group Join cdg In response.CardDeactivations On ci.Item2.ID Equals cdg.CardIssuanceID
                    Into g = Group
                    From cd In g.DefaultIfEmpty
                    Where cd Is Nothing OrElse SystemConfiguration.Current.EBTOnHoldDeactivationReasonIDs.Contains(cd.lkDeactivateReasonID)
                    Order By ci.Item2.CreatedDate Descending
                    Select ci).FirstOrDefault
        Else
            Return (From ci In response.CardIssuances
                    Order By ci.Item2.CreatedDate Descending).FirstOrDefault
        End If
    End Function

    ''' <summary>
    ''' Searches issuances for the family and returns the newest one, deactivated or not.
    ''' </summary>
    Shared Function GetLatestFamilyCardIssuance(family As Family) As Tuple(Of String, FarmersMarketCardIssuance)
        If family Is Nothing Then
            Return Nothing
        End If
        Dim filter = New EBTCardIssuanceFilter(family, True, False)
        Dim response = DataServicesFactory.GetFoodDataService().GetFarmersMarketCardIssuances(filter)
        Return GetLatestCardIssuance(response)
    End Function

    ''' <summary>
    ''' Like the family version but for one individual, and MustBeActive is passed on, so True skips
    ''' issuances deactivated for reasons outside the on-hold list.
    ''' </summary>
    Shared Function GetLatestIndividualCardIssuance(individual As Individual, Optional MustBeActive As Boolean? = Nothing) As Tuple(Of String, FarmersMarketCardIssuance)
        If individual Is Nothing Then
            Return Nothing
        End If
        Dim filter = New EBTCardIssuanceFilter(individual, True, False)
        Dim response = DataServicesFactory.GetFoodDataService().GetFarmersMarketCardIssuances(filter)
        Return GetLatestCardIssuance(response, MustBeActive)
    End Function

    ''' <summary>
    ''' Newest issuance for a mock participant, with no active filter.
    ''' </summary>
    Shared Function GetLatestMockParticipantCardIssuance(mockParticipant As MockParticipant) As Tuple(Of String, FarmersMarketCardIssuance)
        If mockParticipant Is Nothing Then
            Return Nothing
        End If
        Dim filter = New EBTCardIssuanceFilter(mockParticipant, True, False)
        Dim response = DataServicesFactory.GetFoodDataService().GetFarmersMarketCardIssuances(filter)
        Return GetLatestCardIssuance(response)
    End Function

    ''' <summary>
    ''' Maps the issuance's stored guardian ID to a family member, checking ParentGuardian1, then
    ''' ParentGuardian2, then the caretaker. A positive ID that matches none of them falls back to
    ''' ParentGuardian1. A missing or zero ID, or a missing issuance or family, gives Nothing.
    ''' Example: ID 42 with ParentGuardian2ID 42 returns ParentGuardian2.
    ''' </summary>
    Shared Function GetLatestGuardian(cardIssuance As Tuple(Of String, FarmersMarketCardIssuance), family As Family) As ParentGuardianCareTaker
        If cardIssuance IsNot Nothing AndAlso family IsNot Nothing Then
            Dim guardianId = cardIssuance.Item2.ParentGuardianCareTakerID.GetValueOrDefault()
            If guardianId > 0 Then
                If family.ParentGuardian1ID = guardianId Then
                    Return family.ParentGuardian1
                ElseIf family.ParentGuardian2ID.GetValueOrDefault() = guardianId Then
                    Return family.ParentGuardian2
                ElseIf family.CareTakerID.GetValueOrDefault() = guardianId Then
                    Return family.CareTaker
                Else
                    Return family.ParentGuardian1
                End If
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Same matching for proxies, but a positive ID that matches neither Proxy1 nor Proxy2 returns
    ''' Nothing with no fallback; an empty proxy slot is skipped.
    ''' </summary>
    Shared Function GetLatestProxy(cardIssuance As Tuple(Of String, FarmersMarketCardIssuance), family As Family) As Proxy
        If cardIssuance IsNot Nothing AndAlso family IsNot Nothing Then
            Dim proxyId = cardIssuance.Item2.ProxyID.GetValueOrDefault()
            If proxyId > 0 Then
                If (family.Proxy1 IsNot Nothing) AndAlso family.Proxy1.ID = proxyId Then
                    Return family.Proxy1
                ElseIf (family.Proxy2 IsNot Nothing) AndAlso family.Proxy2.ID = proxyId Then
                    Return family.Proxy2
                End If
            End If
        End If
        Return Nothing
    End Function

    Shared Function Search(filter As EBTCardIssuanceFilter) As EBTCardIssuanceSearchResponse
        Return DataServicesFactory.GetFoodDataService().GetCardIssuances(filter)
    End Function

    ''' <summary>
    ''' Runs Search once per filter through the ParallelExecute extension and returns the responses
    ''' as a list.
    ''' </summary>
    Shared Function SearchAll(filters As IEnumerable(Of EBTCardIssuanceFilter)) As List(Of EBTCardIssuanceSearchResponse)
        Return filters.ParallelExecute(AddressOf Search)
    End Function

    ''' <summary>
    ''' Checks a number with the Luhn algorithm. Starting from the rightmost digit, every second
    ''' digit is doubled, with 9 taken off any result above 9, and the number passes when the total
    ''' is a multiple of 10.
    ''' </summary>
    Shared Function IsValidLuhnCheckDigit(number As String) As Boolean
        ' Null or empty input, a single character, or text that is not all digits all return False.
        If Not String.IsNullOrEmpty(number) AndAlso number.Length >= 2 AndAlso number.All(Function(c) c >= "0"c AndAlso c <= "9"c) Then
            Dim sum As Integer = 0
            ' Starts True so the rightmost digit, the check digit itself, is added without
            ' doubling.
            Dim alternate As Boolean = True
            ' Val turns each character into its digit value; the check above lets only 0 to 9
            ' reach here.
            For Each digit As Integer In number.Select(Function(__) Val(__)).Reverse
                If alternate Then
                    sum += digit
                Else
                    Dim value As Integer = 2 * digit
                    ' Example: 79927398713 reversed is 3,1,7,8,9,3,7,2,9,9,7. Doubling every
                    ' second digit gives 2, 16 to 7, 6, 4 and 18 to 9. The total
                    ' 3+2+7+7+9+6+7+4+9+9+7 is 70, so it passes.
                    sum += If(value > 9, value - 9, value)
                End If
                alternate = (Not alternate)
            Next
            Return sum Mod 10 = 0
        End If
        Return False
    End Function



End Class
