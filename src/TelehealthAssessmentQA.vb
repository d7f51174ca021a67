''' <summary>
''' Model pairing a question's ID and text with an answer's ID and text.
''' </summary>
Public Class TelehealthAssessmentQA
    Inherits ModelBase

    Public Property QuestionID As Integer
    Public Property QuestionText As String
    Public Property AnswerID As Integer
    Public Property AnswerText As String

End Class
