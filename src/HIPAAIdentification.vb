' Holds one identification entry: a name, an identification number and a taxonomy code, tied by
' number to a record, table, type, address, qualifier and claim filing indicator.
#Region "HIPAAIdentification"
Public Class HIPAAIdentification
	Public Property HIPAAIdentification_pk As Integer
	Public Property Record_fk As Integer
	Public Property DBTable_fk As Integer
	Public Property HIPAAIdentificationType_fk As Integer
	Public Property Name As String
	''' <summary>
	''' The _fk fields are non-nullable Integers, so an unset link reads as 0 rather than Nothing.
	''' </summary>
	Public Property Address_fk As Integer
	Public Property IdentificationNumber As String
	Public Property IdentificationQualifier_fk As Integer
	Public Property ClaimFilingIndicator_fk As Integer
	Public Property TaxonomyCode As String
	Public Property StartDate As Date
	Public Property EndDate As Date
End Class
#End Region
