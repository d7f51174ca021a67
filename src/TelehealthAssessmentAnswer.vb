' Model for one assessment answer on an appointment. It holds free-form text and an optional
' chosen answer ID for an optional question, plus a family-specific flag.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Data.Entity

Public Class TelehealthAssessmentAnswer
    Inherits ModelBase

    Public Property AppointmentID As Integer
    Public Property FamilySpecific As Boolean
    Public Property AssessmentQuestionID As Integer?
    Public Property FreeFormAnswerText As String
    Public Property AssessmentQuestionAnswerID As Integer?

End Class
