Imports System.Runtime.Serialization

<DataContract()>
Partial Public Class PhalconFamilyData
	' All the data for this message from Phalcon to allow the Family editor, etc
	'	to access it.
	<DataMember()> Public MessageControlID As String
	<DataMember()> Public IdentificationProofDocumentIDs As Dictionary(Of String, Integer)
	<DataMember()> Public CHRNumber As String
	<DataMember()> Public Family As Family
	<DataMember()> Public Participants As List(Of Individual)
	<DataMember()> Public PhysicalAddress As Address
	<DataMember()> Public MailingAddress As Address

	''' <summary>
	''' Parameterless constructor for callers that fill the fields themselves.
	''' </summary>
	Public Sub New()
	End Sub
	Public Sub New(MessageControlID As String)
		' Look up the PhalconFamilyData with the given ID's Individuals

		With Tormevo.Model.Family.GetFamilyDataByPhalconMessageControlID(MessageControlID)
			' The lookup result, its Family and the Family's individual lists must not be Nothing.
			Me.MessageControlID = MessageControlID
			Me.Family = .Family
			Me.Participants = .Participants
			Me.PhysicalAddress = .PhysicalAddress
			Me.MailingAddress = .MailingAddress
			' The Family takes the message's addresses, replacing whatever it held before.
			Me.Family.PhysicalAddress = Me.PhysicalAddress
			Me.Family.MailingAddress = Me.MailingAddress

			' Convenience stuff.
			For Each participant In Me.Participants
				' Every participant is added both as an individual and as a living individual.
				Me.Family.AllIndividuals.Add(participant)
				Me.Family.LivingIndividuals.Add(participant)
			Next
		End With
	End Sub

End Class
