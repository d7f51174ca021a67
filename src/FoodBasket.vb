''' <summary>
''' Defines a named food basket with a start date, optional end date and active flag, and owns a
''' collection of FoodBasketDetail rows. FoodBasketDetails wires its collection to
''' FixupFoodBasketDetails, so each added detail gets this basket's ID as its FoodBasketID. Saving,
''' listing, deleting and usage checks go to the vendor data service.
''' </summary>
Public Class FoodBasket
    Inherits ModelBase

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region
#Region "Properties"


    Public Overridable Property Name As String


    Public Overridable Property StartDate As Date

    Public Overridable Property EndDate As Date?

    Public Overridable Property IsActive As Boolean


#End Region

#Region "Relationship"

    Private m_FoodBasketDetails As ICollection(Of FoodBasketDetail)

    Public Overridable Property FoodBasketDetails As ICollection(Of FoodBasketDetail)
        Get
            ' Created lazily on first read with the fixup handler already attached, so adding to a
            ' fresh basket's list sets each detail's foreign key.
            If Me.m_FoodBasketDetails Is Nothing Then
                Dim newCollection = New FixupCollection(Of FoodBasketDetail)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupFoodBasketDetails
                Me.m_FoodBasketDetails = newCollection
            End If

            Return Me.m_FoodBasketDetails
        End Get
        Set
            ' Reassigning the same instance is skipped, which keeps the handler from being
            ' attached twice.
            If Not Object.ReferenceEquals(
                    Me.m_FoodBasketDetails,
                    Value) Then

                Dim previousCollection = TryCast(Me.m_FoodBasketDetails, FixupCollection(Of FoodBasketDetail))
                If Not previousCollection Is Nothing Then
                    ' Unhooked so that items added later to the old collection no longer receive
                    ' this basket's ID.
                    RemoveHandler previousCollection.CollectionChanged, AddressOf FixupFoodBasketDetails
                End If

                Me.m_FoodBasketDetails = Value
                Dim newCollection = TryCast(Me.m_FoodBasketDetails, FixupCollection(Of FoodBasketDetail))
                ' Only a FixupCollection is hooked. Any other ICollection is stored as given, and
                ' items added to it get no FoodBasketID from this class.
                If Not newCollection Is Nothing Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupFoodBasketDetails
                End If
            End If
        End Set
    End Property

    Private Sub FixupFoodBasketDetails(
            ByVal sender As Object,
            ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)

        ' Copies the basket's ID at the moment of the add. For example, with ID 12, each new
        ' detail gets FoodBasketID 12; if the ID changes later, the new value is not pushed to
        ' existing items.
        If Not e.NewItems Is Nothing Then
            For Each item As FoodBasketDetail In e.NewItems
                item.FoodBasketID = ID
            Next
        End If
        If Not e.OldItems Is Nothing Then
            For Each item As FoodBasketDetail In e.OldItems
            Next
        End If

    End Sub
#End Region
    Public Function Save() As FoodBasket
        Return DataServicesFactory.GetVendorDataservice().InsertOrUpdateFoodBasket(Me)
    End Function

    Public Shared Function InsertOrUpdateFoodBasket(FoodBasket As FoodBasket) As FoodBasket
        Return DataServicesFactory.GetVendorDataservice().InsertOrUpdateFoodBasket(FoodBasket)
    End Function

    Public Shared Function GetAllFoodBaskets() As Generic.List(Of FoodBasket)
        Return DataServicesFactory.GetVendorDataservice().GetAllFoodBaskets()

    End Function
    Public Shared Function GetActiveFoodBaskets() As Generic.List(Of FoodBasket)
        Return DataServicesFactory.GetVendorDataservice().GetActiveFoodBaskets()
    End Function
    ''' <summary>
    ''' The ID parameter shadows the basket's own ID property, so the lookup uses the argument and
    ''' not Me.ID.
    ''' </summary>
    Public Function GetAllFoodBasketDetailsByFoodBasket(ID As Integer) As Generic.List(Of FoodBasketDetail)
        Return DataServicesFactory.GetVendorDataservice().GetAllFoodBasketDetailsByFoodBasket(ID)

    End Function

    Public Function GetAllFoodBasketDetails() As Generic.List(Of FoodBasketDetail)
        Return DataServicesFactory.GetVendorDataservice().GetAllFoodBasketDetails()

    End Function

    Public Shared Function GetIsFoodBasketUsed(FoodBasketId As Integer) As Boolean
        Return DataServicesFactory.GetVendorDataservice().GetIsFoodBasketUsed(FoodBasketId)
    End Function
    Public Shared Function DeleteFoodBasket(FoodBasketId As Integer) As Boolean
        ' Returns True after the service call returns. If the call throws, the exception
        ' propagates instead.
        DataServicesFactory.GetVendorDataservice().DeleteFoodBasket(FoodBasketId)
        Return True
    End Function

    Public Shared Sub UpdateFoodBasketActiveStatus()
        DataServicesFactory.GetVendorDataservice().UpdateFoodBasketActiveStatus()
    End Sub

End Class
