' Holds one rebate line for an invoice: the UPC, subcategory, category and unit descriptions, the
' subcategory ID, the effective date and rebate amount, and an optional formula can count and
' algorithm ID. It holds data only.
Imports System.Runtime.Serialization

Public Class RebateInvoicePurchaseDetail
	Inherits ModelBase

	<DataMember>
	Public Property UPCDescription As String

	<DataMember>
	Public Property FoodSubcategoryDescription As String

	<DataMember>
	Public Property CategoryDescription As String

	<DataMember>
	Public Property UoMDescription As String

	<DataMember>
	Public Property FoodSubcategoryID As Integer

	<DataMember>
	Public Property EffectiveDate As Date

	<DataMember>
	Public Property RebateAmount As Decimal

	<DataMember>
	Public Property FormulaCans As Nullable(Of Integer)

	<DataMember>
	Public Property AlgorithmID As Nullable(Of Integer)

End Class
