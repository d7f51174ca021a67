' Holds one line of a food instrument type: a food subcategory and its quantity. The subcategory
' is loaded lazily from the cache and then used to produce the unit of measure and the quantity
' text.
Imports System.Collections.Generic
Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class FoodInstrumentTypeDetail
    Inherits ModelBase

    Public Sub New()
    End Sub

    <DataMember()>
    Public Overridable Property FoodInstrumentTypeID As Integer

    <DataMember()>
    Public Overridable Property FoodSubcategoryID As Integer

    Private m_FoodSubcategory As FoodSubcategory
    Public Property FoodSubcategory As FoodSubcategory
    Get
        ' Comparing the Integer ID with Nothing compares it with 0, so an unset ID never triggers
        ' a cache lookup.
        If m_FoodSubcategory Is Nothing AndAlso FoodSubcategoryID <> Nothing Then
            m_FoodSubcategory = Cache.RetrieveFromList(Of FoodSubcategory)(0, FoodSubcategoryID)
        End If
        Return m_FoodSubcategory
    End Get
        Set(value As FoodSubcategory)
            m_FoodSubcategory = value
            ' Assigning Nothing clears the ID to 0.
            If value Is Nothing Then FoodSubcategoryID = 0 Else FoodSubcategoryID = value.ID
        End Set
    End Property

    ''' <summary>
    ''' Returns the UOM of the food subcategory
    ''' </summary>
    ''' <value>The uom.</value>
    Public ReadOnly Property UOM() As String
        Get
            ' Reading FoodSubcategory may itself trigger the cache lookup; an empty string comes
            ' back when no subcategory is found.
            If FoodSubcategory IsNot Nothing Then
                Return FoodSubcategory.GetUnitOfMeasureByCategoryCode
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property QuantityString() As String
        Get
            ' Goes through the lazily loaded subcategory, passing it the quantity, today's date
            ' and the current time for formatting.
            Return FoodSubcategory.GetQuantityStringbyCategoryCode(Quantity, TormevoDate.Today, TormevoDateTime.Now)
        End Get
    End Property



    <DataMember()>
    Public Overridable Property Quantity As Decimal

    ''' <summary>
    ''' Despite the variable name, this queries the food data service.
    ''' </summary>
    Public Shared Function GetFoodinstrumentTypeDetails(FoodInstrumentTypeID As Integer) As List(Of FoodInstrumentTypeDetail)
        Dim redemptionDS As IFoodDataService = DataServicesFactory.GetFoodDataService()
        Return redemptionDS.GetFoodinstrumentTypeDetails(FoodInstrumentTypeID)
    End Function


End Class
