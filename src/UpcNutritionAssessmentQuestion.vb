' Describes one nutrition assessment question for a food category: its text, an acceptable value,
' the comparison operator, sort order, an active flag and the answers recorded against it. The
' operator is stored as ctOperatorID and is looked up in the shared Operator.Operators list on
' first read, then cached. The answers list is created on demand, so its getter never returns
' Nothing. AddOrUpdateNutrtitionAssesmentQuestion hands the whole instance and its FoodCategoryID
' to the food data service from DataServicesFactory and returns that service's integer result.
Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup

<DataContract()>
Public Class UpcNutritionAssessmentQuestion
    Inherits ModelBase

    Private m_FoodCategory As FoodCategory
    ''' <summary>
    ''' Not a DataMember; only FoodCategoryID is serialized.
    ''' </summary>
    Public Property FoodCategory As FoodCategory
        Get
            Return m_FoodCategory
        End Get
        Set(value As FoodCategory)
            m_FoodCategory = value
        End Set
    End Property

    Private m_QuestionText As String
    <DataMember()>
    Public Property QuestionText As String
        Get
            Return m_QuestionText
        End Get
        Set(value As String)
            m_QuestionText = value
        End Set
    End Property

    Private m_AcceptableValue As Decimal
    <DataMember()>
    Public Property AcceptableValue As Decimal
        Get
            Return m_AcceptableValue
        End Get
        Set(value As Decimal)
            m_AcceptableValue = value
        End Set
    End Property

    Private m_AcceptableValueOperator As [Operator]
    Public Property AcceptableValueOperator As [Operator]
        Get
            ' Looks up only when nothing is cached and the ID is positive: ctOperatorID = 3
            ' selects the entry whose ID is 3. SingleOrDefault gives Nothing when none match, so
            ' the lookup repeats on the next read, and throws if several match. Changing
            ' ctOperatorID after a successful lookup does not refresh the cached Operator.
            If m_AcceptableValueOperator Is Nothing AndAlso m_ctOperatorID > 0 Then
                m_AcceptableValueOperator = (From x In [Operator].Operators Where x.ID = m_ctOperatorID).SingleOrDefault
            End If
            Return m_AcceptableValueOperator
        End Get
        Set(value As [Operator])
            ' Assigning an Operator does not update ctOperatorID, which is the serialized value;
            ' assigning Nothing lets the getter resolve again from ctOperatorID.
            m_AcceptableValueOperator = value
        End Set
    End Property

    Private m_SortOrder As Integer
    <DataMember()>
    Public Property SortOrder As Integer
        Get
            Return m_SortOrder
        End Get
        Set(value As Integer)
            m_SortOrder = value
        End Set
    End Property

    Private m_IsActive As Boolean
    <DataMember()>
    Public Property IsActive As Boolean
        Get
            Return m_IsActive
        End Get
        Set(value As Boolean)
            m_IsActive = value
        End Set
    End Property

    Private m_FoodCategoryID As Integer
    <DataMember()>
    Public Property FoodCategoryID As Integer
        Get
            Return m_FoodCategoryID
        End Get
        Set(value As Integer)
            m_FoodCategoryID = value
        End Set
    End Property

    Private m_ctOperatorID As Integer
    <DataMember()>
    Public Property ctOperatorID As Integer
        Get
            Return m_ctOperatorID
        End Get
        Set(value As Integer)
            m_ctOperatorID = value
        End Set
    End Property

    Private m_UpcNutritionAssessmentAnswers As List(Of UpcNutritionAssessmentAnswer)
    <DataMember()>
    Public Overridable Property UpcNutritionAssessmentAnswers As List(Of UpcNutritionAssessmentAnswer)
        Get
            ' Replaces a Nothing field, whether never set or set to Nothing through the setter,
            ' with an empty list, so callers can add to it without a null check.
            If m_UpcNutritionAssessmentAnswers Is Nothing Then
                m_UpcNutritionAssessmentAnswers = New List(Of UpcNutritionAssessmentAnswer)()
            End If
            Return m_UpcNutritionAssessmentAnswers
        End Get
        Set(value As List(Of UpcNutritionAssessmentAnswer))
            m_UpcNutritionAssessmentAnswers = value
        End Set
    End Property

    Private _IsAdded As Boolean
    ''' <summary>
    ''' Neither this nor IsUpdated is a DataMember, so both flags are lost when the object is
    ''' serialized.
    ''' </summary>
    Public Property IsAdded As Boolean
        Get
            Return _IsAdded
        End Get
        Set(value As Boolean)
            _IsAdded = value
        End Set
    End Property

    Private _IsUpdated As Boolean
    Public Property IsUpdated As Boolean
        Get
            Return _IsUpdated
        End Get
        Set(value As Boolean)
            _IsUpdated = value
        End Set
    End Property

    ''' <summary>
    ''' Passes FoodCategoryID separately as well as inside Me. The result is returned unchanged;
    ''' this method sets no ID or flag on the instance.
    ''' </summary>
    Public Function AddOrUpdateNutrtitionAssesmentQuestion() As Integer
        Dim AssessmentSvc = DataServicesFactory.GetFoodDataService()
        Return AssessmentSvc.AddOrUpdateUpcNutritionAssessmentQuestion(Me, Me.FoodCategoryID)
    End Function

End Class
