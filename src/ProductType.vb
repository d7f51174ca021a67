' Describes a kind of inventory product: its name, type identifier, display order, notes and a set
' of Boolean flags. Every shared function passes its request to the inventory data service.
' GetProductTypes chooses the service call by category, and GetProductTypesByEnum wraps a single
' result in a list for callers that expect one. Equals treats two instances as the same type when
' both ID and Name match.
#Region "Using"

Imports System.Runtime.Serialization

#End Region

<DataContract()> _
Public Class ProductType
    Inherits ModelBase

    <DataMember()> _
    Public Property DisplayOrder() As Integer
        Get
            Return Me._DisplayOrder
        End Get
        Set(ByVal value As Integer)
            Me._DisplayOrder = value
        End Set
    End Property
    Private _DisplayOrder As Integer

    <DataMember()> _
    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set(ByVal value As String)
            Me._Name = value
        End Set
    End Property
    Private _Name As String

    <DataMember()> _
    Public Property TypeIdentifier() As String
        Get
            Return Me._TypeIdentifier
        End Get
        Set(ByVal value As String)
            Me._TypeIdentifier = value
        End Set
    End Property
    Private _TypeIdentifier As String

    <DataMember()> _
    Public Property IsSerialized() As Boolean
        Get
            Return Me._IsSerialized
        End Get
        Set(ByVal value As Boolean)
            Me._IsSerialized = value
        End Set
    End Property
    Private _IsSerialized As Boolean

    <DataMember()> _
    Public Property IsBreastPump() As Boolean
        Get
            Return Me._IsBreastPump
        End Get
        Set(ByVal value As Boolean)
            Me._IsBreastPump = value
        End Set
    End Property
    Private _IsBreastPump As Boolean

    <DataMember()> _
    Public Property IsBreastPumpSupplies() As Boolean
        Get
            Return Me._IsBreastPumpSupplies
        End Get
        Set(ByVal value As Boolean)
            Me._IsBreastPumpSupplies = value
        End Set
    End Property
    Private _IsBreastPumpSupplies As Boolean

    <DataMember()> _
    Public Property IsSystem() As Boolean
        Get
            Return Me._IsSystem
        End Get
        Set(ByVal value As Boolean)
            Me._IsSystem = value
        End Set
    End Property
    Private _IsSystem As Boolean

    <DataMember()> _
    Public Property CanExpire() As Boolean
        Get
            Return Me._CanExpire
        End Get
        Set(ByVal value As Boolean)
            Me._CanExpire = value
        End Set
    End Property
    Private _CanExpire As Boolean

    <DataMember()> _
    Public Property IsMaintenanceRequired() As Boolean
        Get
            Return Me._IsMaintenanceRequired
        End Get
        Set(ByVal value As Boolean)
            Me._IsMaintenanceRequired = value
        End Set
    End Property
    Private _IsMaintenanceRequired As Boolean

    <DataMember()> _
    Public Property IsReorderThresholdRequired() As Boolean
        Get
            Return Me._IsReorderThresholdRequired
        End Get
        Set(ByVal value As Boolean)
            Me._IsReorderThresholdRequired = value
        End Set
    End Property
    Private _IsReorderThresholdRequired As Boolean

    <DataMember()> _
    Public Property IsIssueToWicParticipant() As Boolean
        Get
            Return Me._IsIssueToWicParticipant
        End Get
        Set(ByVal value As Boolean)
            Me._IsIssueToWicParticipant = value
        End Set
    End Property
    Private _IsIssueToWicParticipant As Boolean

    <DataMember()> _
    Public Property IsActive() As Boolean
        Get
            Return Me._IsActive
        End Get
        Set(ByVal value As Boolean)
            Me._IsActive = value
        End Set
    End Property
    Private _IsActive As Boolean

    <DataMember()> _
    Public Property Notes() As String
        Get
            Return Me._Notes
        End Get
        Set(ByVal value As String)
            Me._Notes = value
        End Set
    End Property
    Private _Notes As String

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Maps a category onto one of two service calls. The four pump categories all return the same
    ''' GetBreastPumps list, BreastPumpSupplies returns the supplies list, and any other value
    ''' throws, so callers must pass one of these five.
    ''' </summary>
    Public Shared Function GetProductTypes(ByVal ProductType As ProductTypeCategory) As IList(Of ProductType)

        Dim ITL As New List(Of ProductType)

        'Different things needs to happen depending on which type of inventory is being requested
        Select Case ProductType
            Case ProductTypeCategory.MultiUseBreastPumps, ProductTypeCategory.SingleUseElectricBreastPumps,
                 ProductTypeCategory.SingleUseBreastPumps, ProductTypeCategory.SingleUseManualBreastPumps
                ITL = DataServicesFactory.GetInventoryDataservice().GetBreastPumps()
            Case ProductTypeCategory.BreastPumpSupplies
                ITL = DataServicesFactory.GetInventoryDataservice().GetBreastPumpSupplies()
            Case Else
                Throw New Exception("Unknown Inventory Type Category Supplied to GetProductTypes funciton.")
        End Select

        Return ITL

    End Function
    ''' <summary>
    ''' Returns a list with exactly one element, the service result, even when that result is
    ''' Nothing. The Product.ProductType getter relies on this by taking First.
    ''' </summary>
    Public Shared Function GetProductTypesByEnum(ByVal ProductTypeID As Integer) As IList(Of ProductType)

        Dim ITL As New List(Of ProductType)

        ITL.Add(DataServicesFactory.GetInventoryDataservice().GetProductTypes(ProductTypeID))

        Return ITL

    End Function

    ''' <summary>
    ''' Returns the single type directly rather than wrapped in a list, from the same service call
    ''' as GetProductTypesByEnum.
    ''' </summary>
    Public Shared Function GetProductTypeByEnum(ByVal ProductTypeID As Integer) As ProductType
        Dim IT As New ProductType
        IT = DataServicesFactory.GetInventoryDataservice().GetProductTypes(ProductTypeID)
        Return IT
    End Function

    Public Shared Function InsertOrUpdateProductType(ByVal ProductType As ProductType) As ProductType

        Return DataServicesFactory.GetInventoryDataservice().InsertOrUpdateProductType(ProductType)

    End Function
    ''' <summary>
    ''' IsAll is handed to the service as is; the service decides which types each value returns.
    ''' </summary>
    Public Shared Function GetProductTypesByStatus(ByVal IsAll As Boolean) As List(Of ProductType)

        Return DataServicesFactory.GetInventoryDataservice().GetProductTypesByStatus(IsAll)

    End Function
    ''' <summary>
    ''' Returns the integer the service reports as the next free identifier. TypeIdentifier is a
    ''' String property, so the value needs converting before it is stored there.
    ''' </summary>
    Public Shared Function GetTheNextAvailableTypeIdentifier() As Integer

        Return DataServicesFactory.GetInventoryDataservice().GetTheNextAvailableTypeIdentifier()

    End Function
    ''' <summary>
    ''' Passes the name to the service unchanged, with no trimming or case change here.
    ''' </summary>
    Public Shared Function IsProductNameAvailable(ByVal TypeName As String) As Boolean

        Return DataServicesFactory.GetInventoryDataservice().IsProductNameAvailable(TypeName)

    End Function
    Public Shared Function GetProductTypesByIsBreastPump() As List(Of ProductType)

        Return DataServicesFactory.GetInventoryDataservice().GetProductTypesByIsBreastPump()

    End Function
    Public Shared Function GetBreastPumps() As List(Of ProductType)

        Return DataServicesFactory.GetInventoryDataservice().GetBreastPumps()

    End Function
    Public Shared Function GetBreastPumpSupplies() As List(Of ProductType)

        Return DataServicesFactory.GetInventoryDataservice().GetBreastPumpSupplies()

    End Function
    ''' <summary>
    ''' Equality needs both the ID and the Name to match, so a renamed copy of the same row is not
    ''' equal. Names are compared with the VB = operator, under which Nothing equals an empty
    ''' string, so a type named Nothing and one named "" with the same ID compare equal. A null or
    ''' non-ProductType argument gives False.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim Other As ProductType = TryCast(obj, ProductType)
        Return Other IsNot Nothing AndAlso Other.ID = Me.ID AndAlso Other.Name = Me.Name
    End Function
End Class
