' Holds one holiday record, with its date, name, internal description and the IDs of the clinic,
' local agency and state agency it applies to, as data-contract members for serialization.
Imports System.Runtime.Serialization


<DataContract()>
Public Class Holiday
	Inherits ModelBase

#Region "Properties"

	<DataMember>
	Public Property HolidayDate As DateTime
	<DataMember>
	Public Property Name As String

	''' <summary>
	''' an internal description of the holiday.
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	<DataMember>
	Public Property Description As String
	<DataMember>
	Public Property ClinicID() As Integer?

	<DataMember>
	Public Property LocalAgencyID() As Integer?

	<DataMember>
	Public Property StateAgencyID() As Integer

#End Region
#Region "Methods"
	' None
#End Region
#Region "State Machine"

#End Region
End Class
