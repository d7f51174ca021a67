' Data-contract subclass of AssessmentQuestionAnswer that adds no members of its own.
Option Explicit On
Imports Tormevo.Utilities.Interfaces
Imports Tormevo.Utilities.Services
Imports Tormevo.Utilities.Functions
Imports Tormevo.Utilities.Enums
Imports System.Runtime.Serialization

<DataContract()>
Public Class AssessmentQuestionAnswerModel
    Inherits AssessmentQuestionAnswer

End Class
