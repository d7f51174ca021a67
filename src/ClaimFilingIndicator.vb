' Holds one HIPAA code with its description, a RecMode number and start and end dates.
#Region "ClaimFilingIndicator"
Public Class ClaimFilingIndicator
	Public Property ClaimFilingIndicator_pk As Integer
	Public Property HIPAACode As String
	Public Property Description As String
	Public Property RecMode As Integer
	Public Property StartDate As Date
	Public Property EndDate As Date
End Class
#End Region
