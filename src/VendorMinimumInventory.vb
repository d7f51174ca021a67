' Minimum-inventory definition for a peer group, with effective and expiration dates and detail
' lines, plus shared lookups through data services. Details sit in a FixupCollection created on
' first read, whose handler points added details at this record and clears removed ones still
' pointing here. GetCurrentVendorMinimumInventory loads the peer group's current definition and
' swaps its details for a plain list holding only lines with Quantity above 0.
' GetInventoryAuditMinimumAllowedQuantity sums that filtered list for one subcategory. The
' price-survey variant returns the loaded record unfiltered.
Imports System.Collections.Specialized
Imports System.Runtime.Serialization
Imports Tormevo.Utilities.Extensions

<DataContract>
Public Class VendorMinimumInventory
    Inherits ModelBase

    <DataMember()>
    Public Overridable Property PeerGroupID As Integer

    <DataMember()>
    Public Overridable Property EffectiveDate As Date

    ''' <summary>
    ''' Nullable, so a definition can have no end date.
    ''' </summary>
    <DataMember()>
    Public Overridable Property ExpirationDate As System.Nullable(Of Date)

    <DataMember()>
    Public Overridable Property VendorMinimumInventoryDetails As ICollection(Of VendorMinimumInventoryDetail)
        Get
            If _VendorMinimumInventoryDetails Is Nothing Then
                Dim newCollection As New FixupCollection(Of VendorMinimumInventoryDetail)
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorMinimumInventoryDetails
                _VendorMinimumInventoryDetails = newCollection
            End If
            Return _VendorMinimumInventoryDetails
        End Get
        Set(value As ICollection(Of VendorMinimumInventoryDetail))
            ' Reassigning the same collection returns early; otherwise the handler moves to the
            ' new value only if it is a FixupCollection.
            If _VendorMinimumInventoryDetails IsNot value Then
                Dim previousValue As FixupCollection(Of VendorMinimumInventoryDetail) = TryCast(_VendorMinimumInventoryDetails, FixupCollection(Of VendorMinimumInventoryDetail))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorMinimumInventoryDetails
                End If
                _VendorMinimumInventoryDetails = value
                Dim newValue As FixupCollection(Of VendorMinimumInventoryDetail) = TryCast(value, FixupCollection(Of VendorMinimumInventoryDetail))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorMinimumInventoryDetails
                End If
            End If
        End Set
    End Property
    Private _VendorMinimumInventoryDetails As ICollection(Of VendorMinimumInventoryDetail)


    ''' <summary>
    ''' Only stores the reference; PeerGroupID is not updated to match.
    ''' </summary>
    Public Overridable Property PeerGroup As PeerGroup
        Get
            Return _PeerGroup
        End Get
        Set(value As PeerGroup)
            If _PeerGroup IsNot value Then
                Dim previousValue As PeerGroup = _PeerGroup
                _PeerGroup = value
            End If
        End Set
    End Property
    Private _PeerGroup As PeerGroup

    Private Sub FixupVendorMinimumInventoryDetails(ByVal sender As Object, ByVal e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As VendorMinimumInventoryDetail In e.NewItems
                ' Keeps each added detail's back-reference pointing at the definition that holds
                ' it.
                item.VendorMinimumInventory = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As VendorMinimumInventoryDetail In e.OldItems
                ' A detail already moved to another definition keeps that link.
                If item.VendorMinimumInventory Is Me Then
                    item.VendorMinimumInventory = Nothing
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Returns the Integer produced by the data service's insert.
    ''' </summary>
    Public Function Save() As Integer
        Return DataServicesFactory.GetVendorDataservice.InsertVendorMinimumInventory(Me)
    End Function

    Public Shared Function GetUpc(UpcID As Integer) As UPC
        ' Reads through the food data service, not the vendor one.
        Return DataServicesFactory.GetFoodDataService.GetUpc(UpcID)
    End Function

    ''' <summary>
    ''' The quantity the peer group's current minimum inventory requires of the subcategory (its
    ''' detail lines summed); 0 when there is no current minimum inventory.
    ''' </summary>
    Public Shared Function GetInventoryAuditMinimumAllowedQuantity(PeerGroupId As Integer, FoodSubCategoryID As Integer) As Integer
        Dim Current As VendorMinimumInventory = GetCurrentVendorMinimumInventory(PeerGroupId)
        If Current Is Nothing Then Return 0
        ' Example: lines (subcategory 4, qty 3), (4, 2) and (9, 5) with FoodSubCategoryID 4 give
        ' 5; a subcategory with no lines gives 0.
        Return Current.VendorMinimumInventoryDetails.Where(Function(_i) _i.FoodSubCategoryID = FoodSubCategoryID).Sum(Function(_i) _i.Quantity)
    End Function

    Public Shared Function GetCurrentVendorMinimumInventory(PeerGroupId As Integer) As VendorMinimumInventory
        Dim VendorMinimumInventory As VendorMinimumInventory = DataServicesFactory.GetVendorDataservice.GetCurrentVendorMinimumInventory(PeerGroupId)
        ' Example: detail quantities 3, 0 and -1 leave a list holding only the 3 line.
        Dim DetailList As New List(Of VendorMinimumInventoryDetail)()

        If VendorMinimumInventory IsNot Nothing Then
            DetailList.AddRange(VendorMinimumInventory.VendorMinimumInventoryDetails.Where(Function(_i) _i.Quantity > 0).ToList())
            ' The new List is not a FixupCollection, so the setter attaches no handler and later
            ' adds to it set no back-reference. The lines filtered out raise no removal event, so
            ' they keep pointing at this record.
            VendorMinimumInventory.VendorMinimumInventoryDetails = DetailList
        End If

        Return VendorMinimumInventory
    End Function

    Public Shared Function GetCurrentVendorMinimumInventoryForPriceSurvey(PeerGroupId As Integer) As VendorMinimumInventory
        ' Returns the definition as loaded, zero and negative quantity lines included.
        Dim VendorMinimumInventory As VendorMinimumInventory = DataServicesFactory.GetVendorDataservice.GetCurrentVendorMinimumInventory(PeerGroupId)
        Return VendorMinimumInventory
    End Function

    Public Shared Function SearchVendorPriceSurveyAndMinimumInventoryDefintion(FoodSubcategoryID As Integer) As Integer
        ' Returns the Integer the data service yields for the subcategory.
        Return DataServicesFactory.GetVendorDataservice.SearchVendorPriceSurveyAndMinimumInventoryDefintion(FoodSubcategoryID)
    End Function
End Class
