' Describes returned formula: the food subcategory returned, the family or individual, inventory
' transaction ids for the return and the issue, an EBT void transaction, and lists of food
' instruments issued and voided with it. The constructor creates an empty void transaction and two
' empty lists so callers can add to them at once. FoodSubcategory is read from the cache on demand
' using FoodSubcategoryID and stays in step with that id when set. Shared methods send the record
' and its MidMonthIssuedFormula to the food data service to add them, and read records and
' descriptions back.
Imports System.Runtime.Serialization
<DataContract()> _
Partial Public Class ReturnedFormula
    Inherits ModelBase
    ''' <summary>
    ''' Data contract deserialization does not call this constructor, so a deserialized instance
    ''' holds only what was serialized for these members, which may be Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_EBTVoidTransaction = New EBTVoidTransaction()
        m_ReturnedFormulaIssuedFoodInstruments = New List(Of ReturnedFormulaIssuedFoodInstrument)
        m_ReturnedFormulaVoidFoodInstruments = New List(Of ReturnedFormulaVoidFoodInstrument)
    End Sub



    Private m_FoodSubCategory As FoodSubcategory
    ''' <summary>
    ''' Has no DataMember attribute, so only FoodSubcategoryID travels when serialized. The getter
    ''' looks up the cache only when no object is held and the id is above 0, and it keeps the
    ''' result.
    ''' </summary>
    Public Property FoodSubcategory() As FoodSubcategory
        Get
            'Lazy load the subcategory since it's represented by an id in the dataabase
            If m_FoodSubCategory Is Nothing And m_FoodSubCategoryID > 0 Then
                'Attempts secondary caching for the information

                m_FoodSubCategory = Cache.RetrieveFromList(Of FoodSubcategory)(0, m_FoodSubCategoryID)

            End If
            Return m_FoodSubCategory
        End Get
        Set(ByVal value As FoodSubcategory)
            m_FoodSubCategory = value
            ' Assigning Nothing resets the id to 0, so the getter will not look it up again. In
            ' FoodInstrumentVoid, by contrast, clearing the object keeps the id.
            Me.FoodSubcategoryID = If(value Is Nothing, 0, value.ID)
        End Set
    End Property

    Public ReadOnly Property FoodSubCategoryDescription() As String
        Get
            ' Goes through the lazy getter, so reading this may trigger the cache lookup. With id
            ' 0 and no object set, FoodSubcategory is Nothing and this line raises
            ' NullReferenceException.
            Return FoodSubcategory.Description
        End Get
    End Property

    Private m_FoodSubCategoryID As Integer
    <DataMember()> _
    Public Property FoodSubcategoryID() As Integer
        Get
            Return m_FoodSubCategoryID
        End Get
        Set(ByVal value As Integer)
            m_FoodSubCategoryID = value
        End Set
    End Property

    Private _FamilyID As Integer?
    <DataMember()> _
    Public Property FamilyID() As Integer?
        Get
            Return _FamilyID
        End Get
        Set(ByVal value As Integer?)
            _FamilyID = value
        End Set
    End Property
    Private _IndividualID As Integer?
    <DataMember()> _
    Public Property IndividualID() As Integer?
        Get
            Return _IndividualID
        End Get
        Set(ByVal value As Integer?)
            _IndividualID = value
        End Set
    End Property
    Private _ReturnedInventoryTransactionID As Integer?
    <DataMember()> _
    Public Property ReturnedInventoryTransactionID() As Integer?
        Get
            Return _ReturnedInventoryTransactionID
        End Get
        Set(ByVal value As Integer?)
            _ReturnedInventoryTransactionID = value
        End Set
    End Property
    Private _IssuedInventoryTransactionID As Integer?
    <DataMember()> _
    Public Property IssuedInventoryTransactionID() As Integer?
        Get
            Return _IssuedInventoryTransactionID
        End Get
        Set(ByVal value As Integer?)
            _IssuedInventoryTransactionID = value
        End Set
    End Property
    Private _EBTVoidTransactionID As Integer?
    <DataMember()> _
    Public Property EBTVoidTransactionID() As Integer?
        Get
            Return _EBTVoidTransactionID
        End Get
        Set(ByVal value As Integer?)
            _EBTVoidTransactionID = value
        End Set
    End Property
    ''' <summary>
    ''' Created empty by the constructor. The setter replaces the whole list reference, including
    ''' with Nothing.
    ''' </summary>
    Private m_ReturnedFormulaIssuedFoodInstruments As List(Of ReturnedFormulaIssuedFoodInstrument)
    <DataMember()> _
    Public Property ReturnedFormulaIssuedFoodInstruments() As List(Of ReturnedFormulaIssuedFoodInstrument)
        Get
            Return m_ReturnedFormulaIssuedFoodInstruments
        End Get
        Set(ByVal value As List(Of ReturnedFormulaIssuedFoodInstrument))
            m_ReturnedFormulaIssuedFoodInstruments = value
        End Set
    End Property
    Private m_ReturnedFormulaVoidFoodInstruments As List(Of ReturnedFormulaVoidFoodInstrument)
    <DataMember()> _
    Public Property ReturnedFormulaVoidFoodInstruments() As List(Of ReturnedFormulaVoidFoodInstrument)
        Get
            Return m_ReturnedFormulaVoidFoodInstruments
        End Get
        Set(ByVal value As List(Of ReturnedFormulaVoidFoodInstrument))
            m_ReturnedFormulaVoidFoodInstruments = value
        End Set
    End Property
    Private m_EBTVoidTransaction As EBTVoidTransaction
    <DataMember()> _
    Public Property EBTVoidTransaction() As EBTVoidTransaction
        Get
            Return m_EBTVoidTransaction
        End Get
        Set(ByVal value As EBTVoidTransaction)
            m_EBTVoidTransaction = value
        End Set
    End Property
    Private _IncreasedFormulaIssuance As MidMonthIssuedFormula
    <DataMember()> _
    Public Property IncreasedFormulaIssuance() As MidMonthIssuedFormula
        Get
            Return _IncreasedFormulaIssuance
        End Get
        Set(ByVal value As MidMonthIssuedFormula)
            _IncreasedFormulaIssuance = value
        End Set
    End Property

    Public Shared Function AddReturnedFormula(ByVal ReturnedFormulaObj As ReturnedFormula, ByVal MidMonthIssuedFormulaObj As MidMonthIssuedFormula) As Integer
        ' Both objects go to the service in one call, and the integer it returns is passed back
        ' unchanged.
        AddReturnedFormula = DataServicesFactory.GetFoodDataService.AddReturnedFormula(ReturnedFormulaObj, MidMonthIssuedFormulaObj)
    End Function

    Public Shared Function GetReturnedFormula(ByVal ReturnedFormulaID As Integer) As ReturnedFormula
        GetReturnedFormula = DataServicesFactory.GetFoodDataService.GetReturnedFormula(ReturnedFormulaID)
    End Function

    ''' <summary>
    ''' Looks up by inventory transaction id, not by returned formula id.
    ''' </summary>
    Public Shared Function GetReturnedFoodSubCategoryDescription(ByVal InventoryTransactionID As Integer) As String
        GetReturnedFoodSubCategoryDescription = DataServicesFactory.GetFoodDataService.GetReturnedFoodSubCategoryDescription(InventoryTransactionID)
    End Function

End Class
