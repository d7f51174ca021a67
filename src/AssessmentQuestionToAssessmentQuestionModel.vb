' Link record between an assessment question and an assessment question model, carrying a dietary
' parent ID. AssessmentQuestionModel holds a list of these.
Option Explicit On
Imports Tormevo.Utilities.Interfaces
Imports Tormevo.Utilities.Services
Imports Tormevo.Utilities.Functions
Imports Tormevo.Utilities.Enums
Imports System.Runtime.Serialization

<DataContract()>
Public Class AssessmentQuestionToAssessmentQuestionModel
    Inherits ModelBase
#Region "Properties"

    <DataMember()>
    Public Property AssessmentQuestionID As Integer
    <DataMember()>
    Public Property AssessmentQuestionModelID As Integer
    <DataMember()>
    Public Property DietaryQuestionParentID As Integer

#End Region


End Class
