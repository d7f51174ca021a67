' Records an increased formula issuance made mid-month. It links a returned formula, a family and
' an individual, and holds the issue date, the original and new food subcategory ids, and the
' increase in reconstituted fluid ounces. An instance is passed with a ReturnedFormula to
' ReturnedFormula.AddReturnedFormula and is also the type of
' ReturnedFormula.IncreasedFormulaIssuance. Two shared methods ask the food data service how many
' earlier operations of this kind exist, one counted by family and one by individual.
Imports System.Runtime.Serialization

<DataContract()> _
Partial Public Class MidMonthIssuedFormula
    Inherits ModelBase

    ''' <summary>
    ''' Plain integer that defaults to 0; nothing in this class assigns it.
    ''' </summary>
    Private _ReturnedFormulaID As Integer
    <DataMember()> _
    Public Property ReturnedFormulaID() As Integer
        Get
            Return _ReturnedFormulaID
        End Get
        Set(ByVal value As Integer)
            _ReturnedFormulaID = value
        End Set
    End Property
    Private _FamilyID As Integer
    <DataMember()> _
    Public Property FamilyID() As Integer
        Get
            Return _FamilyID
        End Get
        Set(ByVal value As Integer)
            _FamilyID = value
        End Set
    End Property
    Private _IndividualID As Integer
    <DataMember()> _
    Public Property IndividualID() As Integer
        Get
            Return _IndividualID
        End Get
        Set(ByVal value As Integer)
            _IndividualID = value
        End Set
    End Property
    Private _MidMonthIssueDate As DateTime
    <DataMember()> _
    Public Property MidMonthIssueDate() As DateTime
        Get
            Return _MidMonthIssueDate
        End Get
        Set(ByVal value As DateTime)
            _MidMonthIssueDate = value
        End Set
    End Property
    Private _OriginalFoodSubcategoryID As Integer
    <DataMember()> _
    Public Property OriginalFoodSubcategoryID() As Integer
        Get
            Return _OriginalFoodSubcategoryID
        End Get
        Set(ByVal value As Integer)
            _OriginalFoodSubcategoryID = value
        End Set
    End Property
    Private _NewFoodSubcategoryID As Integer
    <DataMember()> _
    Public Property NewFoodSubcategoryID() As Integer
        Get
            Return _NewFoodSubcategoryID
        End Get
        Set(ByVal value As Integer)
            _NewFoodSubcategoryID = value
        End Set
    End Property
    ''' <summary>
    ''' Whole ounces only. Unlike FoodSubcategoryAuthorization.ReconstitutedFluidOunces, which is a
    ''' nullable Decimal, this is an Integer that defaults to 0.
    ''' </summary>
    Private _IncreasedReconstitutedFluidOunce As Integer
    <DataMember()> _
    Public Property IncreasedReconstitutedFluidOunce() As Integer
        Get
            Return _IncreasedReconstitutedFluidOunce
        End Get
        Set(ByVal value As Integer)
            _IncreasedReconstitutedFluidOunce = value
        End Set
    End Property
    ''' <summary>
    ''' Each call goes to the data service, and nothing is cached here.
    ''' </summary>
    Public Shared Function GetNumberOfPreviousMidMonthIssuanceOperations(ByVal FamilyID As Integer) As Integer
        GetNumberOfPreviousMidMonthIssuanceOperations = DataServicesFactory.GetFoodDataService.GetNumberOfPreviousMidMonthIssuanceOperations(FamilyID)
    End Function
    ''' <summary>
    ''' Counts by individual id instead of family id, and like the family version it calls the
    ''' service on every use.
    ''' </summary>
    Public Shared Function GetNumberOfPreviousMidMonthIssuanceOperationsForFosterKid(ByVal IndividualID As Integer) As Integer
        GetNumberOfPreviousMidMonthIssuanceOperationsForFosterKid = DataServicesFactory.GetFoodDataService.GetNumberOfPreviousMidMonthIssuanceOperationsForFosterKid(IndividualID)
    End Function
End Class
