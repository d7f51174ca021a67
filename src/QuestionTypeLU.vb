''' <summary>
''' The question sets GetAssessmentQuestions returns. The dietary questions are asked for with 1
''' and the vendor authorization questions with 4.
''' </summary>
Public Enum QuestionTypeLU
    FamilyAssessment = 2
End Enum
