' Stores one decimal answer given for a UPC to a nutrition assessment question, linking both by
' integer ID and, optionally, by object reference. Only the question ID and AnswerValue carry
' DataMember, so under DataContract serialization the UPC, UpcID and AssessmentQuestion are not
' carried across.
Imports System.Runtime.Serialization

<DataContract()>
Public Class UpcNutritionAssessmentAnswer
    Inherits ModelBase
    ''' <summary>
    ''' Shared and not ReadOnly, so changing it changes the bound for every instance. The
    ''' AnswerValue setter does not compare against it, so any range check happens outside this
    ''' class. 99999.999 allows five integer and three fractional digits.
    ''' </summary>
    Public Shared AnswerValueMaxValue As Decimal = 99999.999D

    Private m_UPC As UPC
    Public Property UPC As UPC
        Get
            Return m_UPC
        End Get
        Set(value As UPC)
            m_UPC = value
        End Set
    End Property

    Private m_UpcID As Integer
    ''' <summary>
    ''' Not a DataMember, unlike the question ID.
    ''' </summary>
    Public Property UpcID As Integer
        Get
            Return m_UpcID
        End Get
        Set(value As Integer)
            m_UpcID = value
        End Set
    End Property

    Private m_UpcNutritionAssessmentQuestionID As Integer
    <DataMember()>
    Public Property UpcNutritionAssessmentQuestionID As Integer
        Get
            Return m_UpcNutritionAssessmentQuestionID
        End Get
        Set(value As Integer)
            m_UpcNutritionAssessmentQuestionID = value
        End Set
    End Property

    Private m_AssessmentQuestion As UpcNutritionAssessmentQuestion
    Public Property AssessmentQuestion As UpcNutritionAssessmentQuestion
        Get
            Return m_AssessmentQuestion
        End Get
        Set(value As UpcNutritionAssessmentQuestion)
            m_AssessmentQuestion = value
        End Set
    End Property

    Private m_AnswerValue As Decimal
    <DataMember()>
    Public Property AnswerValue As Decimal
        Get
            Return m_AnswerValue
        End Get
        Set(value As Decimal)
            m_AnswerValue = value
        End Set
    End Property


End Class
