' Data contract for one product inventory row: its IDs, item and package descriptions, available
' quantity, and listing and back-order status. A single shared method loads all rows through the
' inventory data service. Nothing here computes or checks values.
Imports System.Runtime.Serialization

''' <summary>
''' Marked both Serializable and DataContract, so it can go through either serialization path. Every
''' property is Overridable, so a subclass can replace its get and set.
''' </summary>
<Serializable()> <DataContract()> Public Class MCHProductInventory
    Inherits ModelBase

#Region " properties "


    Private _ProductID As Integer
    <DataMember()> Public Overridable Property ProductID As Integer
        Get
            Return _ProductID
        End Get
        Set(value As Integer)
            _ProductID = value
        End Set
    End Property


    ''' <summary>
    ''' Unlike ProductID, the item ID is a string, so its text is kept exactly as given.
    ''' </summary>
    Private _MCHItemID As String
    <DataMember()> Public Overridable Property MCHItemID As String
        Get
            Return _MCHItemID
        End Get
        Set(value As String)
            _MCHItemID = value
        End Set
    End Property


    Private _ItemDesc As String
    <DataMember()> Public Overridable Property ItemDesc As String
        Get
            Return _ItemDesc
        End Get
        Set(value As String)
            _ItemDesc = value
        End Set
    End Property


    Private _PackageDesc As String
    <DataMember()> Public Overridable Property PackageDesc As String
        Get
            Return _PackageDesc
        End Get
        Set(value As String)
            _PackageDesc = value
        End Set
    End Property


    Private _QuantityAvailable As Integer
    <DataMember()> Public Overridable Property QuantityAvailable As Integer
        Get
            Return _QuantityAvailable
        End Get
        Set(value As Integer)
            _QuantityAvailable = value
        End Set
    End Property


    ''' <summary>
    ''' A nullable Boolean gives three states: True, False, or Nothing when no value was set.
    ''' </summary>
    Private _NotListedAnymore As Nullable(Of Boolean)
    <DataMember()> Public Overridable Property NotListedAnymore As Nullable(Of Boolean)
        Get
            Return _NotListedAnymore
        End Get
        Set(value As Nullable(Of Boolean))
            _NotListedAnymore = value
        End Set
    End Property


    Private _IsBackOrdered As Nullable(Of Boolean)
    <DataMember()> Public Overridable Property IsBackOrdered As Nullable(Of Boolean)
        Get
            Return _IsBackOrdered
        End Get
        Set(value As Nullable(Of Boolean))
            _IsBackOrdered = value
        End Set
    End Property


    ''' <summary>
    ''' Nullable and set independently of IsBackOrdered. The class does not keep the two consistent.
    ''' </summary>
    Private _BackOrderQuantity As Nullable(Of Integer)
    <DataMember()> Public Overridable Property BackOrderQuantity As Nullable(Of Integer)
        Get
            Return _BackOrderQuantity
        End Get
        Set(value As Nullable(Of Integer))
            _BackOrderQuantity = value
        End Set
    End Property

#End Region

#Region "...dataservice calls..."
    ''' <summary>
    ''' Returns whatever list the inventory data service builds. No filter is applied here, so
    ''' NotListedAnymore rows are not excluded by this method.
    ''' </summary>
    Public Shared Function GetAllMCHProductInventory() As List(Of MCHProductInventory)
        Return DataServicesFactory.GetInventoryDataservice().GetAllMCHProductInventory
    End Function
#End Region


End Class
