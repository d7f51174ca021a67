' Models one card given to a card holder and links it to the inventory transaction that took the
' card out of a clinic warehouse. The holder is identified by a family guardian or proxy, a foster
' individual, or a mock participant. The issue methods find the product, resolve the clinic's
' warehouse, find or create the card's item and issue one unit. They then store the transaction on
' this instance and save it through the inventory data service. The shared lookups fetch issuances
' through the food data service, pick the newest by creation date, and map its guardian or proxy
' ID back onto a family's members, while card numbers can be checked with the Luhn mod-10 rule.
Imports System.Runtime.Serialization
Imports System.Web
Imports Tormevo.Framework

<DataContract()>
Partial Public Class CardIssuance
    Inherits ModelBase

    ''' <summary>
    ''' Cached transaction object; InventoryTransactionID is the persisted key behind it.
    ''' </summary>
    Private m_InventoryTransaction As InventoryTransaction

    ''' <summary>
    ''' Inventory Transaction Item
    ''' </summary>
    <DataMember()>
    Public Property InventoryTransaction() As InventoryTransaction
        Get
            ' Loads lazily: the first read when only the ID is set fetches the transaction once
            ' and caches it, while an ID of 0 or less yields Nothing.
            If m_InventoryTransaction Is Nothing AndAlso m_InventoryTransactionID > 0 Then _
                m_InventoryTransaction = InventoryTransaction.GetInventoryTransaction(m_InventoryTransactionID)
            Return m_InventoryTransaction
        End Get
        Set(value As InventoryTransaction)
            ' Setting Nothing clears only the cached object and keeps the old ID, so the next read
            ' reloads the transaction for that ID.
            m_InventoryTransaction = value
            If value IsNot Nothing Then _
                m_InventoryTransactionID = value.ID
        End Set
    End Property

    Private m_Family As Family
    ''' <summary>
    ''' Not a DataMember and not tied to FamilyID, so assigning a family leaves FamilyID unchanged
    ''' and the object is not serialized with the card.
    ''' </summary>
    Public Property Family() As Family
        Get
            Return m_Family
        End Get
        Set(value As Family)
            m_Family = value
        End Set
    End Property

    Private m_FosterIndividual As Individual
    <DataMember>
    Public Property FosterIndividual() As Individual
        Get
            Return m_FosterIndividual
        End Get
        Set(value As Individual)
            m_FosterIndividual = value
            ' Only a non-null individual updates FosterIndividualID; assigning Nothing keeps the
            ' previous ID.
            If m_FosterIndividual IsNot Nothing Then
                FosterIndividualID = m_FosterIndividual.ID
            End If
        End Set
    End Property

    Private m_ParentGuardianCareTaker As ParentGuardianCareTaker
    <DataMember()>
    Public Property ParentGuardianCareTaker() As ParentGuardianCareTaker
        Get
            Return m_ParentGuardianCareTaker
        End Get
        Set(value As ParentGuardianCareTaker)
            m_ParentGuardianCareTaker = value
            ' Only a non-null guardian updates ParentGuardianCareTakerID; Proxy and ProxyID below
            ' follow the same rule.
            If m_ParentGuardianCareTaker IsNot Nothing Then
                ParentGuardianCareTakerID = m_ParentGuardianCareTaker.ID
            End If
        End Set
    End Property

    Private m_Proxy As Proxy
    <DataMember()>
    Public Property Proxy() As Proxy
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

    Private m_CardHolderName As String

    Public Property CardHolderName() As String
        Get

            ' The name is rebuilt on every read, so any value assigned through the setter is
            ' replaced, unless the card has neither a FamilyID nor a foster individual.
            ' Family cards use the guardian when one is set and the proxy otherwise;
            ' cards without a FamilyID use the foster individual. The two-space separator is
            ' part of the output.
            If (FamilyID.HasValue) Then
                ' Proxy is read whenever no guardian object is set, so a family card needs either
                ' ParentGuardianCareTaker or Proxy loaded before this is read.
                If Me.ParentGuardianCareTaker Is Nothing Then
                    m_CardHolderName = Me.Proxy.FirstName & "  " & Me.Proxy.LastName
                Else
                    m_CardHolderName = Me.ParentGuardianCareTaker.FirstName & "  " & Me.ParentGuardianCareTaker.LastName
                End If
            ElseIf FosterIndividual IsNot Nothing Then
                m_CardHolderName = FosterIndividual.FullName
            End If
            Return m_CardHolderName
        End Get
        Set(value As String)
            m_CardHolderName = value
        End Set
    End Property

    ''' <summary>
    ''' Key of the issuing inventory transaction; both issue methods copy it from the transaction
    ''' they create.
    ''' </summary>
    Private m_InventoryTransactionID As Integer
    <DataMember()>
    Public Overridable Property InventoryTransactionID() As Integer
        Get
            Return m_InventoryTransactionID
        End Get
        Set(value As Integer)
            m_InventoryTransactionID = value
        End Set
    End Property

    Private m_ParentGuardianCaretakerID As Integer?
    <DataMember()>
    Public Overridable Property ParentGuardianCareTakerID() As Integer?
        Get
            Return m_ParentGuardianCaretakerID
        End Get
        Set(value As Integer?)
            m_ParentGuardianCaretakerID = value
        End Set
    End Property

    Private m_ProxyID As Integer?
    <DataMember()>
    Public Overridable Property ProxyID() As Integer?
        Get
            Return m_ProxyID
        End Get
        Set(value As Integer?)
            m_ProxyID = value
        End Set
    End Property

    Private m_FamilyID As Integer?
    <DataMember()>
    Public Overridable Property FamilyID() As Integer?
        Get
            Return m_FamilyID
        End Get
        Set(value As Integer?)
            m_FamilyID = value
        End Set
    End Property

    ''' <summary>
    ''' Set only by IssueCardForMockParticipant, which does not set FamilyID.
    ''' </summary>
    Private m_MockParticipantID As Integer?
    <DataMember()>
    Public Overridable Property MockParticipantID() As Integer?
        Get
            Return m_MockParticipantID
        End Get
        Set(value As Integer?)
            m_MockParticipantID = value
        End Set
    End Property

    Private m_FosterIndividualID As Integer?
    <DataMember()>
    Public Overridable Property FosterIndividualID() As Integer?
        Get
            Return m_FosterIndividualID
        End Get
        Set(value As Integer?)
            m_FosterIndividualID = value
        End Set
    End Property

    Public Function GetCardIssuances(FamilyID As Integer) As IList(Of CardIssuance)
        ' The EBT flag is True only when a current clinic exists and has EBT enabled; a missing
        ' clinic or unset setting counts as False, and the last argument is always False here.
        Return DataServicesFactory.GetInventoryDataservice().GetActiveCardHolders(FamilyID, ProductTypes.IDCard, Clinic.Current IsNot Nothing AndAlso Clinic.Current.IsEBTEnabled.GetValueOrDefault(), False)
    End Function

    Public Function GetFosterCardIssuances(IndividualID As Integer) As IList(Of CardIssuance)
        ' Same clinic EBT rule as GetCardIssuances, keyed by the foster child's individual ID
        ' instead of a family.
        Return DataServicesFactory.GetInventoryDataservice().GetActiveFosterChildCardHolders(IndividualID, ProductTypes.IDCard, Clinic.Current IsNot Nothing AndAlso Clinic.Current.IsEBTEnabled.GetValueOrDefault(), False)
    End Function

    ''' <summary>
    ''' Returns Nothing without any inventory change when no ID-card product exists. The card number
    ''' is matched to an existing item first; an unknown number gets a new item whose WIC serial
    ''' number is the card number, saved and received into the warehouse as one unit so there is
    ''' stock to issue. One unit is then issued and the saved issuance is returned.
    ''' </summary>
    Public Function IssueIDCard(CardNumber As String, _FamilyID As Integer, ClinicID As Integer, _Individual As Individual, IsFoster As Boolean) As CardIssuance
        Dim Product As Product = New Product
        ' The new Product is replaced at once; only the first ID-card product found is used.
        Product = Product.GetProducts(ProductTypes.IDCard).FirstOrDefault()
        If (Product IsNot Nothing) Then
            Dim objWarehouseModel = New Warehouse()
            objWarehouseModel.ID = DataServicesFactory.GetInventoryDataservice().GetWareHouseIDByClinicID(ClinicID)
            Dim item As Item = DataServicesFactory.GetInventoryDataservice.GetItemByProductType(CardNumber, ProductTypes.IDCard)
            If IsNothing(item) Then
                item = New Item With {
                .Name = Product.Name,
                .ProductID = Product.ID,
                .WICSerialNumber = CardNumber
            }
                ' Save returns the new key, which must be on the item before it is stocked and
                ' issued.
                item.ID = item.Save
                Dim IT As InventoryTransaction = objWarehouseModel.AddItemToInventoryFromNoWhere(Product.ID, item.ID, 1)
            End If
            ' 0 is passed when the card goes to the family without a named individual.
            Dim IndID As Integer
            If _Individual Is Nothing Then
                IndID = 0
            Else
                IndID = _Individual.ID
            End If

            ' Assigning through the property also copies the transaction's ID; the item object is
            ' attached to the returned transaction before saving.
            Me.InventoryTransaction = objWarehouseModel.IssueItemFromInventory(item.ID, 1, _FamilyID, IndID, Nothing, Nothing)
            Me.InventoryTransaction.Item = item
            InventoryTransactionID = Me.InventoryTransaction.ID
            ' The foster path is keyed on the individual and reads _Individual.ID, so IsFoster
            ' needs a non-null _Individual; other cards are keyed on _FamilyID.
            If IsFoster Then
                Return DataServicesFactory.GetInventoryDataservice.SaveFosterCardIssuance(Me, _Individual.ID)
            Else
                Return DataServicesFactory.GetInventoryDataservice.SaveCardIssuance(Me, _FamilyID)
            End If

        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Issue a card for a mock participant.
    ''' </summary>
    ''' <param name="CardNumber">Current card number to issue to mock participant.</param>
    ''' <param name="MockParticipant">Mock participant receiving the card.</param>
    ''' <param name="ProductType">EBTCard or IDCard based on what type of card needs to be issued.</param>
    Public Function IssueCardForMockParticipant(CardNumber As String, MockParticipant As MockParticipant, ProductType As ProductTypes) As CardIssuance
        Dim Product As Product = New Product
        Product = Product.GetProducts(ProductType).FirstOrDefault()

        If (Product IsNot Nothing) Then
            Dim objWarehouseModel = New Warehouse()
            ' The warehouse comes from the mock participant's clinic.
            objWarehouseModel.ID = DataServicesFactory.GetInventoryDataservice().GetWareHouseIDByClinicID(MockParticipant.ClinicID)
            ' Any product type other than IDCard is named "EBT Card".
            Dim itemName As String = If(ProductType = ProductTypes.IDCard, "ID Card", "EBT Card")

            If Not (IsNothing(Product)) Then
                ' Unlike IssueIDCard, no existing item is looked up by card number; the item comes
                ' from SaveItem and is issued through Warehouse.IssueIDCard for either card type.
                Dim item As Item = DataServicesFactory.GetInventoryDataservice.SaveItem(Product.ID, CardNumber, itemName)
                Me.InventoryTransaction = objWarehouseModel.IssueIDCard(item.ID)
                InventoryTransactionID = Me.InventoryTransaction.ID
                Me.InventoryTransaction.Item = item
                ' No FamilyID is set here; the mock participant ID identifies the holder, and the
                ' issuance is saved through SaveCardIssuanceNoFamily.
                MockParticipantID = MockParticipant.ID
            End If

            Return DataServicesFactory.GetInventoryDataservice.SaveCardIssuanceNoFamily(Me)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Families and foster children use separate certification checks before an ID card is issued.
    ''' </summary>
    Public Shared Function CheckCertification(FamilyID As Integer) As Boolean
        Return DataServicesFactory.GetCertificationDataService().CheckCertificationForIDCardIssuance(FamilyID)
    End Function

    Public Shared Function CheckFosterChildCertification(IndividualID As Integer) As Boolean
        Return DataServicesFactory.GetCertificationDataService().CheckFosterCertificationForIDCardIssuance(IndividualID)
    End Function

    Public Shared Function IsCardNumberAlreadyUsed(CardNumber As String, ProductTypeID As Integer) As Boolean
        Return DataServicesFactory.GetInventoryDataservice.IsCardNumberAlreadyUsed(CardNumber, ProductTypeID)
    End Function

    ''' <summary>
    ''' Overload without the activity filter: the newest issuance is returned whether or not it was
    ''' deactivated.
    ''' </summary>
    Public Shared Function GetLatestCardIssuance(response As EBTCardIssuanceSearchResponse) As Tuple(Of String, CardIssuance)
        Return GetLatestCardIssuance(response, Nothing)
    End Function

    Public Shared Function GetLatestCardIssuance(response As EBTCardIssuanceSearchResponse, MustBeActive As Boolean?) As Tuple(Of String, CardIssuance)
        ' A null response or one without issuances yields Nothing.
        If response Is Nothing OrElse Not response.HasCardIssuances() Then Return Nothing
        ' MustBeActive is nullable and only True turns on the filter; Nothing, False, or a
        ' response with no deactivations fall through to the plain newest-by-date pick.
        If MustBeActive AndAlso response.HasCardDeactivations() Then
            ' Left join of issuances to their deactivations by issuance ID: an issuance stays a
            ' candidate when it has no deactivation or when a deactivation's reason ID is in the
            ' configured on-hold list. For example, if the newest card was deactivated for a
            ' reason outside that list and an older card was put on hold, the older card is
            ' returned. A card with several deactivations appears once per deactivation, so one
            ' on-hold row is enough to keep it.
            Dim inactiveCardIssuances = (From ci In response.CardIssuances
                                         Group Join cdg In response.CardDeactivations
                                             On ci.Item2.ID Equals cdg.CardIssuanceID
                                             Into GroupCards = Group
                                         From cd In GroupCards.DefaultIfEmpty()
                                         Where cd Is Nothing OrElse SystemConfiguration.Current.EBTOnHoldDeactivationReasonIDs.Contains(cd.lkDeactivateReasonID)
                                         Order By ci.Item2.CreatedDate Descending
                                         Select ci).FirstOrDefault()
            Return inactiveCardIssuances
        Else
            Return (From ci In response.CardIssuances Order By ci.Item2.CreatedDate Descending).FirstOrDefault()
        End If
    End Function

    Public Shared Function GetLatestFamilyCardIssuance(family As Family) As Tuple(Of String, CardIssuance)
        If family Is Nothing Then Return Nothing

        ' Each of the three lookups passes True and False to the filter; only the subject differs.
        Dim filter As New EBTCardIssuanceFilter(family, True, False)
        Dim response As EBTCardIssuanceSearchResponse = DataServicesFactory.GetFoodDataService().GetCardIssuances(filter)
        ' Family and mock participant lookups never apply the active filter; only the individual
        ' lookup passes MustBeActive through.
        Return GetLatestCardIssuance(response)
    End Function

    Public Shared Function GetLatestIndividualCardIssuance(individual As Individual, Optional MustBeActive As Boolean? = Nothing) As Tuple(Of String, CardIssuance)
        If individual Is Nothing Then Return Nothing

        Dim filter As New EBTCardIssuanceFilter(individual, True, False)
        Dim response As EBTCardIssuanceSearchResponse = DataServicesFactory.GetFoodDataService().GetCardIssuances(filter)
        Return GetLatestCardIssuance(response, MustBeActive)
    End Function

    Public Shared Function GetLatestMockParticipantCardIssuance(mockParticipant As MockParticipant) As Tuple(Of String, CardIssuance)
        If mockParticipant Is Nothing Then Return Nothing

        Dim filter As New EBTCardIssuanceFilter(mockParticipant, True, False)
        Dim response As EBTCardIssuanceSearchResponse = DataServicesFactory.GetFoodDataService().GetCardIssuances(filter)
        Return GetLatestCardIssuance(response)
    End Function

    Public Shared Function GetLatestGuardian(cardIssuance As Tuple(Of String, CardIssuance), family As Family) As ParentGuardianCareTaker
        If cardIssuance Is Nothing OrElse family Is Nothing Then Return Nothing
        ' A missing guardian ID becomes 0, which makes the method return Nothing.
        Dim guardianID As Integer = cardIssuance.Item2.ParentGuardianCareTakerID.GetValueOrDefault()
        If guardianID > 0 Then
            ' Guardian 1 is compared first, then guardian 2, then the caretaker; with guardianID
            ' 42 matching only CareTakerID, the caretaker is returned.
            If family.ParentGuardian1ID = guardianID Then
                Return family.ParentGuardian1
            ElseIf family.ParentGuardian2ID.GetValueOrDefault() = guardianID Then
                Return family.ParentGuardian2
            ElseIf family.CareTakerID.GetValueOrDefault() = guardianID Then
                Return family.CareTaker
            Else
                'default to the principal guardian
                Return family.ParentGuardian1
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike GetLatestGuardian, an ID matching neither proxy gives Nothing instead of a default,
    ''' and each proxy object is null-checked before its ID is compared.
    ''' </summary>
    Public Shared Function GetLatestProxy(cardIssuance As Tuple(Of String, CardIssuance), family As Family) As Proxy
        If cardIssuance Is Nothing OrElse family Is Nothing Then Return Nothing
        Dim proxyID As Integer = cardIssuance.Item2.ProxyID.GetValueOrDefault()
        If proxyID > 0 Then
            If family.Proxy1 IsNot Nothing AndAlso family.Proxy1.ID = proxyID Then
                Return family.Proxy1
            ElseIf family.Proxy2 IsNot Nothing AndAlso family.Proxy2.ID = proxyID Then
                Return family.Proxy2
            End If
        End If
        Return Nothing
    End Function

    Public Shared Function Search(filter As EBTCardIssuanceFilter) As EBTCardIssuanceSearchResponse
        Return DataServicesFactory.GetFoodDataService().GetCardIssuances(filter)
    End Function

    Public Shared Function SearchAll(filters As IEnumerable(Of EBTCardIssuanceFilter)) As List(Of EBTCardIssuanceSearchResponse)
        ' Runs Search once per filter through the ParallelExecute extension and returns the
        ' responses as a list.
        Return filters.ParallelExecute(AddressOf Search)
    End Function

    Public Shared Function IsValidLuhnCheckDigit(number As String) As Boolean
        ' Null, empty, single-character and input that is not all digits 0-9 is rejected
        ' before any digit is summed.
        If String.IsNullOrEmpty(number) OrElse number.Length < 2 OrElse Not number.All(Function(ch) ch >= "0"c AndAlso ch <= "9"c) Then Return False
        'Implementation of the Luhn formula (check digit algorithm) 
        'Also known as mod-10 for account number validation
        'If number is valid then the returned number % 10 should be 0
        Dim CheckSum As Integer = 0
        Dim iTimes2 As Integer
        Dim bEven As Boolean = True

        ' Digits are read right to left, starting with the check digit undoubled; every second
        ' digit is doubled and 9 is subtracted when the double exceeds 9, which equals summing its
        ' two digits. For "18": 8 is added, 1 doubles to 2, total 10, so it passes; "19" totals 11
        ' and fails.
        For Each c As Integer In number.Select(Function(o) Val(o)).Reverse()
            If bEven Then
                CheckSum += c
            Else
                iTimes2 = 2 * c
                CheckSum += If(iTimes2 > 9, iTimes2 - 9, iTimes2)
            End If
            bEven = Not bEven
        Next

        Return (CheckSum Mod 10) = 0
    End Function

End Class
