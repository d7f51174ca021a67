' Holds one inventory product as a data contract and uses the inventory data service for both
' lookups and persistence. ProductType is resolved from ProductTypeID on demand. ManufacturerID
' and Manufacturer are kept in step through the ManufacturerID setter, which can fetch the
' manufacturer. The shared Get and Search functions return service results unchanged, Save writes
' the assigned ID back onto the instance, and CopyTo copies every field into another product.
#Region "Using"

Imports System.Runtime.Serialization

#End Region

<DataContract()> _
Public Class Product
    Inherits ModelBase

    <DataMember()> _
    Public Overridable Property Notes() As String
        Get
            Return Me.m_Notes
        End Get
        Set(ByVal value As String)
            Me.m_Notes = value
        End Set
    End Property
    Private m_Notes As String


    <DataMember()> _
    Public Overridable Property MCHItemID() As String
        Get
            Return Me.m_MCHItemID
        End Get
        Set(ByVal value As String)
            Me.m_MCHItemID = value
        End Set
    End Property
    Private m_MCHItemID As String

    <DataMember()> _
    Public Overridable Property CAPWarehouseID() As String
        Get
            Return Me.m_CAPWarehouseID
        End Get
        Set(ByVal value As String)
            Me.m_CAPWarehouseID = value
        End Set
    End Property
    Private m_CAPWarehouseID As String

    <DataMember()> _
    Public Overridable Property Active() As Boolean
        Get
            Return Me.m_Active
        End Get
        Set(ByVal value As Boolean)
            Me.m_Active = value
        End Set
    End Property
    Private m_Active As Boolean

    <DataMember()> _
    Public Overridable Property ReorderPoint() As Integer
        Get
            Return Me.m_ReorderPoint
        End Get
        Set(ByVal value As Integer)
            Me.m_ReorderPoint = value
        End Set
    End Property
    Private m_ReorderPoint As Integer

    <DataMember()> _
    Public Overridable Property LeadTime() As Integer
        Get
            Return Me.m_LeadTime
        End Get
        Set(ByVal value As Integer)
            Me.m_LeadTime = value
        End Set
    End Property
    Private m_LeadTime As Integer

    <DataMember()> _
    Public Overridable Property ProductType() As ProductType
        Get
            'If the product type object is not set, but the ID is verify that we don't have to try and obtain the object
            If m_ProductType Is Nothing And Me.ProductTypeID > 0 Then
                ' The looked-up type is returned but not stored in m_ProductType, so each read
                ' with no object set calls the service again. First takes the only element of the
                ' one-item list that GetProductTypesByEnum builds. With ProductTypeID 0 or
                ' negative and no object set, the result is Nothing.
                Return Tormevo.Model.ProductType.GetProductTypesByEnum(ProductTypeID).First
            Else
                Return Me.m_ProductType
            End If
        End Get
        Set(ByVal value As ProductType)
            Me.m_ProductType = value
        End Set
    End Property
    Private m_ProductType As ProductType
    ''' <summary>
    ''' Not a data member, so it is not serialized. It reads and writes the name on the ProductType
    ''' object, so a type must be available, either set directly or resolvable from a positive
    ''' ProductTypeID.
    ''' </summary>
    Public Overridable Property ProductTypeName() As String
        Get
            Return Me.ProductType.Name
        End Get
        Set(ByVal value As String)
            Dim pt As ProductType = Me.ProductType
            pt.Name = value
            ' Stores the object back, so a type fetched by the ProductType getter is kept from
            ' here on, and later reads return this renamed instance instead of a fresh lookup.
            Me.m_ProductType = pt
        End Set
    End Property

    <DataMember()> _
    Public Overridable Property Name() As String
        Get
            Return Me.m_Name
        End Get
        Set(ByVal value As String)
            Me.m_Name = value
        End Set
    End Property
    Private m_Name As String

    <DataMember()> _
    Public Overridable Property ManufacturerID() As System.Nullable(Of Integer)
        Get
            ' The Manufacturer object takes precedence over the stored ID. When a Manufacturer is
            ' set, its ID is returned, and m_ManufacturerID is read only while Manufacturer is
            ' Nothing.
            If Me.Manufacturer Is Nothing Then
                Return Me.m_ManufacturerID
            End If
            Return Me.Manufacturer.ID
        End Get

        Set(value As System.Nullable(Of Integer))
            Me.m_ManufacturerID = value
            ' Nothing and zero skip the lookup and clear Manufacturer unless it already carries
            ' that ID. Any other value calls the inventory service on
            ' every set. This includes deserialization, where this member comes after Manufacturer
            ' and replaces it.
            If (Me.m_ManufacturerID) Then
                Me.Manufacturer = DataServicesFactory.GetInventoryDataservice().GetManufacturer(value.Value)
            ElseIf Me.Manufacturer IsNot Nothing AndAlso Not value.Equals(Me.Manufacturer.ID) Then
                Me.Manufacturer = Nothing
            End If
        End Set
    End Property
    Private m_ManufacturerID As Integer?

    <DataMember()> _
    Public Overridable Property Manufacturer() As Manufacturer
        Get
            Return Me._Manufacturer
        End Get
        Set(value As Manufacturer)
            Me._Manufacturer = value
        End Set
    End Property
    Private _Manufacturer As Manufacturer

    <DataMember()> _
    Public Overridable Property ManufacturerModel() As String
        Get
            Return Me.m_ManufacturerModel
        End Get
        Set(ByVal value As String)
            Me.m_ManufacturerModel = value
        End Set
    End Property
    Private m_ManufacturerModel As String

    <DataMember()> _
    Public Overridable Property ProductTypeID() As Integer
        Get
            Return Me.m_ProductTypeID
        End Get
        Set(ByVal value As Integer)
            Me.m_ProductTypeID = value
        End Set
    End Property
    Private m_ProductTypeID As Integer

    Public Shared Function GetProducts(ByVal ProductTypeID As Integer) As IList(Of Product)

        Return DataServicesFactory.GetInventoryDataservice().GetProducts(ProductTypeID)

    End Function
    Public Shared Function GetProduct(ByVal ProductID As Integer) As Product

        Return DataServicesFactory.GetInventoryDataservice().GetProduct(ProductID)

    End Function
    Public Shared Function SearchProducts(ByVal ProductID As Integer?, ByVal ProductName As String,
                                          ByVal ProductTypeIDs As List(Of Integer)) As List(Of Product)

        Return DataServicesFactory.GetInventoryDataservice().SearchProducts(ProductID, ProductName, ProductTypeIDs)

    End Function

    ''' <summary>
    ''' Stores the ID the service returns on this instance before returning it, so a new product
    ''' carries its assigned ID afterwards.
    ''' </summary>
    Public Function Save() As Integer

        Me.ID = DataServicesFactory.GetInventoryDataservice().AddOrUpdateProduct(Me)

        Return Me.ID

    End Function
    ''' <summary>
    ''' Each object is assigned before its ID. ProductType copies the getter's result, so a type
    ''' resolved from the ID becomes a stored object on the target. ManufacturerID is set after
    ''' Manufacturer, and when it is a nonzero value its setter replaces the just-copied
    ''' Manufacturer with a fresh service lookup for that ID. For Nothing or zero, the copied
    ''' Manufacturer is kept because it carries the same ID.
    ''' </summary>
    Public Sub CopyTo(p As Product)
        With p
            .ID = ID
            .Name = Name
            .ProductType = ProductType
            .ProductTypeID = ProductTypeID
            .Manufacturer = Manufacturer
            .ManufacturerID = ManufacturerID
            .ManufacturerModel = ManufacturerModel
            .LeadTime = LeadTime
            .ReorderPoint = ReorderPoint
            .Notes = Notes
            .Active = Active
            .MCHItemID = MCHItemID
            .CAPWarehouseID = CAPWarehouseID
            .CreatedDate = CreatedDate
            .CreatedByAppUser = CreatedByAppUser
            .CreatedByAppUserID = CreatedByAppUserID
            .LastModifiedDate = LastModifiedDate
            .LastModifiedByAppUser = LastModifiedByAppUser
            .LastModifiedByAppUserID = LastModifiedByAppUserID
        End With
    End Sub
End Class
