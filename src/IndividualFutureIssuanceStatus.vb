' Pairs a future issuance status with a month label and a month slot number for one individual.
Imports System.Runtime.Serialization

<DataContract()>
Public Class IndividualFutureIssuanceStatus
	Inherits ModelBase
	<DataMember()>
	Public Property StatusID As FutureIssuanceStatusEnum

	Public ReadOnly Property StatusDescription As String
		Get
			' Worked out on each read and carries no DataMember, so it is not serialized; any
			' StatusID outside the five cases shown reads "Unknown".
			Select Case StatusID
				Case FutureIssuanceStatusEnum.PendingSignature
					Return "Signature Pending"
				Case FutureIssuanceStatusEnum.AlreadyIssued
					Return "Issued"
				Case FutureIssuanceStatusEnum.AvailableForIssuance
					Return "Available"
				Case FutureIssuanceStatusEnum.NotCertified
					Return "Not Certified"
				Case FutureIssuanceStatusEnum.NotEligible
					Return "Not Eligible"
				Case Else
					Return "Unknown"
			End Select
		End Get
	End Property

	<DataMember()>
	Public Property MonthDescription As String

	<DataMember()>
	Public Property Month1or2or3 As Integer
End Class
