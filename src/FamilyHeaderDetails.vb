' Carries a family's clinic name for serialization; the ID constructor fills it from
' Family.GetFamilyHeaderDetails, and the empty constructor leaves it as an empty string.
Imports System.Runtime.Serialization
Imports System.ComponentModel.DataAnnotations
Imports System.Data.Entity

<DataContract()>
Public Class FamilyHeaderDetails
	Private m_ClinicName As String = String.Empty

	Public Sub New()
	End Sub

	Public Sub New(ByVal FamilyID As Integer)
		Dim d = Family.GetFamilyHeaderDetails(FamilyID)
		m_ClinicName = d.ClinicName

	End Sub
	<DataMember()>
	Public Property ClinicName As String
		Get
			Return m_ClinicName
		End Get
		Set(ByVal value As String)
			m_ClinicName = value
		End Set
	End Property
End Class
