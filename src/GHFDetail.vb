' The data-contract models here carry a vendor's minimum-inventory detail rows and the outcome of
' a price survey upload. Each detail row keeps scalar foreign-key IDs alongside object references
' that are either lazily loaded or assigned. Setting a reference also writes the matching ID, so
' both usually stay aligned. Assigning VendorMinimumInventory moves the row between parents'
' VendorMinimumInventoryDetails collections and copies the parent's ID. A shared helper fetches
' the current minimum inventory for a peer group through the vendor data service.
Imports System.Runtime.Serialization
<DataContract()>
Partial Public Class VendorMinimumInventoryDetail
    Inherits ModelBase

    Public Sub New()
        MyBase.new()
    End Sub

    Private m_FoodSubcategory As FoodSubcategory
    <DataMember>
    Public Property FoodSubcategory As FoodSubcategory
        Get
            ' The food data service is queried only when nothing is cached and an ID is set. An ID
            ' of 0 returns Nothing without a call. Once loaded, the cached object is returned even
            ' if FoodSubCategoryID later changes, because that setter does not clear the cache.
            If m_FoodSubcategory Is Nothing AndAlso m_FoodSubcategoryID <> 0 Then
                m_FoodSubcategory = DataServicesFactory.GetFoodDataService.GetFoodSubcategory(m_FoodSubcategoryID)
            End If
            Return m_FoodSubcategory
        End Get
        Set(value As FoodSubcategory)
            m_FoodSubcategory = value
            ' Assigning Nothing clears the cache but keeps the old ID. If that ID is nonzero, the
            ' next Get reloads the same subcategory.
            If value IsNot Nothing Then
                m_FoodSubcategoryID = value.ID
            End If

        End Set
    End Property

    Private m_FoodSubcategoryID As Integer
    <DataMember()>
    Public Property FoodSubCategoryID As Integer
        Get
            Return m_FoodSubcategoryID
        End Get
        Set(value As Integer)
            m_FoodSubcategoryID = value
        End Set
    End Property

    Private m_Quantity As Integer
    <DataMember()>
    Public Property Quantity As Integer
        Get
            Return m_Quantity
        End Get
        Set(value As Integer)
            m_Quantity = value
        End Set
    End Property

    Private m_IsCategoryMinimum As Boolean
    <DataMember()>
    Public Property IsCategoryMinimum As Boolean
        Get
            Return m_IsCategoryMinimum
        End Get
        Set(value As Boolean)
            m_IsCategoryMinimum = value
        End Set
    End Property

    Private m_IsVariety As Boolean
    <DataMember()>
    Public Property IsVariety As Boolean
        Get
            Return m_IsVariety
        End Get
        Set(value As Boolean)
            m_IsVariety = value
        End Set
    End Property

    Private m_VarietyComment As String
    <DataMember()>
    Public Property VarietyComment As String
        Get
            Return m_VarietyComment
        End Get
        Set(value As String)
            m_VarietyComment = value
        End Set
    End Property

    Private m_VendorMinimumInventoryID As Integer
    <DataMember()>
    Public Property VendorMinimumInventoryID As Integer
        Get
            Return m_VendorMinimumInventoryID
        End Get
        Set(value As Integer)
            m_VendorMinimumInventoryID = value
        End Set
    End Property

    Private m_AvailableonPriceSurvey As Boolean
    <DataMember()>
    Public Property AvailableonPriceSurvey As Boolean
        Get
            Return m_AvailableonPriceSurvey
        End Get
        Set(value As Boolean)
            m_AvailableonPriceSurvey = value
        End Set
    End Property

    Private m_RequiredOnPriceSurvey As Boolean
    <DataMember()>
    Public Property RequiredOnPriceSurvey As Boolean
        Get
            Return m_RequiredOnPriceSurvey
        End Get
        Set(value As Boolean)
            m_RequiredOnPriceSurvey = value
        End Set
    End Property

    ''' <summary>
    ''' AlternateUOM and AlternateUnitOfMeasureID are independent auto-properties, and nothing here
    ''' keeps the text and the ID in step.
    ''' </summary>
    <DataMember()>
    Public Property AlternateUOM As String

    <DataMember()>
    Public Property AlternateUnitOfMeasureID As Integer?

    Private m_CalculateNTEByPackageType As Boolean
    <DataMember()>
    Public Property CalculateNTEByPackageType As Boolean
        Get
            Return m_CalculateNTEByPackageType
        End Get
        Set(value As Boolean)
            m_CalculateNTEByPackageType = value
        End Set
    End Property
    Private m_MinimumStockingRequirementlkPackageTypeID As Integer?
    <DataMember()>
    Public Property MinimumStockingRequirementlkPackageTypeID As Integer?
        Get
            Return m_MinimumStockingRequirementlkPackageTypeID
        End Get
        Set(value As Integer?)
            m_MinimumStockingRequirementlkPackageTypeID = value
        End Set
    End Property
    Private m_InventorylkPackageTypeID As Integer?
    <DataMember()>
    Public Property InventorylkPackageTypeID As Integer?
        Get
            Return m_InventorylkPackageTypeID
        End Get
        Set(value As Integer?)
            m_InventorylkPackageTypeID = value
        End Set
    End Property

    Private m_UPCID As Integer?
    <DataMember()>
    Public Property UPCID As Integer?
        Get
            Return m_UPCID
        End Get
        Set(value As Integer?)
            m_UPCID = value
        End Set
    End Property

    Private m_SurveyCtMinimumInventoryDefinitionTypeID As Integer?
    <DataMember()>
    Public Property SurveyCtMinimumInventoryDefinitionTypeID As Integer?
        Get
            Return m_SurveyCtMinimumInventoryDefinitionTypeID
        End Get
        Set(value As Integer?)
            m_SurveyCtMinimumInventoryDefinitionTypeID = value
        End Set
    End Property

    Private m_InventoryCtMinimumInventoryDefinitionTypeID As Integer?
    <DataMember()>
    Public Property InventoryCtMinimumInventoryDefinitionTypeID As Integer?
        Get
            Return m_InventoryCtMinimumInventoryDefinitionTypeID
        End Get
        Set(value As Integer?)
            m_InventoryCtMinimumInventoryDefinitionTypeID = value
        End Set
    End Property

    ''' <summary>
    ''' This property has no DataMember attribute, so the parent object is not part of the contract.
    ''' Only VendorMinimumInventoryID is serialized with the row.
    ''' </summary>
    Public Overridable Property VendorMinimumInventory() As VendorMinimumInventory
        Get
            Return _VendorMinimumInventory
        End Get
        Set(value As VendorMinimumInventory)
            ' Reassigning the same parent instance does nothing. Fixup runs only on an actual
            ' change and receives the previous parent so it can detach from it.
            If Not Object.ReferenceEquals(_VendorMinimumInventory, value) Then
                Dim previousValue As VendorMinimumInventory = _VendorMinimumInventory
                _VendorMinimumInventory = value
                FixupVendorMinimumInventory(previousValue)
            End If
        End Set
    End Property

    Private _VendorMinimumInventory As VendorMinimumInventory


#Region "Change Tracking"


    ''' <summary>
    ''' Keeps both ends of the parent-child link consistent. It removes this row from the old
    ''' parent's collection, adds it to the new parent's collection if absent, then copies the new
    ''' parent's ID. Setting the parent to Nothing only detaches, and VendorMinimumInventoryID keeps
    ''' its old value.
    ''' </summary>
    Private Sub FixupVendorMinimumInventory(previousValue As VendorMinimumInventory)
        If (previousValue IsNot Nothing AndAlso previousValue.VendorMinimumInventoryDetails.Contains(Me)) Then
            previousValue.VendorMinimumInventoryDetails.Remove(Me)

        End If

        If (VendorMinimumInventory IsNot Nothing) Then
            ' The Contains check stops the row being added twice when it is already in the new
            ' parent's collection.
            If Not VendorMinimumInventory.VendorMinimumInventoryDetails.Contains(Me) Then
                VendorMinimumInventory.VendorMinimumInventoryDetails.Add(Me)
            End If

            ' The ID is written only when it differs from the parent's ID. For example, a new row
            ' with ID 0 attached to parent 42 gets VendorMinimumInventoryID = 42.
            If Not Object.Equals(VendorMinimumInventoryID, VendorMinimumInventory.ID) Then
                VendorMinimumInventoryID = VendorMinimumInventory.ID
            End If

        End If
    End Sub
#End Region


    ''' <summary>
    ''' Returns the whole current VendorMinimumInventory for the peer group, not a detail row. The
    ''' result comes entirely from the vendor data service.
    ''' </summary>
    Public Shared Function GetMinumumInventoryDetailByPeerGroup(PeerGroupID As Integer) As VendorMinimumInventory
        Return DataServicesFactory.GetVendorDataservice.GetCurrentVendorMinimumInventory(PeerGroupID)
    End Function
End Class

''' <summary>
''' Pairs a success flag with a message text for a price survey upload, serialized as a data
''' contract.
''' </summary>
<DataContract()>
Public Class PriceSurveyUploadLog
    Inherits ModelBase

    Public Sub New()
        MyBase.new()
    End Sub

    <DataMember()>
    Public Property IsSuccessful As Boolean

    <DataMember()>
    Public Property Message As String
End Class
