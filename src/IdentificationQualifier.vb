' Holds a qualifier's HIPAA code and description, with a RecMode number and start and end dates.
#Region "IdentificationQualifier"
Public Class IdentificationQualifier
	Public Property IdentificationQualifier_pk As Integer
	Public Property HIPAACode As String
	Public Property Description As String
	Public Property RecMode As Integer
	Public Property StartDate As Date
	Public Property EndDate As Date
End Class
#End Region
