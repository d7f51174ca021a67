' Records a risk factor assigned to an individual, with a comment and a high-risk flag; Individual
' is not serialized.
Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup

<DataContract()> _
Public Class AssignedRiskCode
	Inherits ModelBase

	Public Sub New()

	End Sub

	<DataMember()>
	Public Property RiskFactor As RiskFactor

    Public Property Individual As Individual

	<DataMember()> _
	Public Property Comment As String

	<DataMember()> _
	Public Property IsHighRisk As Boolean

End Class
