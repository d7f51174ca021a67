' Records the outcome of sending one queued communication. It stores the delivery method, send
' date, result text, content, the server, path and file involved, the recipient, and any
' auto-dialer reply. Lookups by family or by result ID go through the appointment data service,
' and CopyValuesTo transfers every field onto another instance. Only members marked DataMember
' take part in data-contract serialization.
Imports System.ComponentModel.DataAnnotations

<Serializable(), Runtime.Serialization.DataContract()>
Public Class CommunicationResults
	Inherits ModelBase


	<System.Runtime.Serialization.DataMember()>
	Public Property CommunicationQueueID As Integer


	<System.Runtime.Serialization.DataMember()>
	Public Property ctCommunicationDeliveryMethodID As Integer


	<System.Runtime.Serialization.DataMember()>
	Public Property CommunicationSentDate As Date


	<System.Runtime.Serialization.DataMember()>
	Public Property CommunicationResult As String


	<System.Runtime.Serialization.DataMember()>
	Public Property Content As String


	<System.Runtime.Serialization.DataMember()>
	Public Property ServerName As String


	<System.Runtime.Serialization.DataMember()>
	Public Property PathName As String


	<System.Runtime.Serialization.DataMember()>
	Public Property FileName As String


	<System.Runtime.Serialization.DataMember()>
	Public Property SentTo As String


	''' <summary>
	''' Nullable, so a result can exist without any auto-dialer response date.
	''' </summary>
	<System.Runtime.Serialization.DataMember()>
	Public Property AutoDialerResponseDate As Date?


	<System.Runtime.Serialization.DataMember()>
	Public Property AutoDialerResponse As String

	''' <summary>
	''' Returns the data service's list for the family as it comes.
	''' </summary>
	Public Shared Function GetCommunicationResultsByFamilyID(_FamilyID As Integer) As List(Of CommunicationResults)
		Return DataServicesFactory.GetAppointmentDataService().GetCommunicationResultsByFamilyID(_FamilyID)
	End Function

	Public Shared Function GetCommunicationResultByID(_CommunicationResultID As Integer) As CommunicationResults
		Return DataServicesFactory.GetAppointmentDataService().GetCommunicationResultByID(_CommunicationResultID)
	End Function

	''' <summary>
	''' Overwrites the ID and all eleven properties on Target. A Nothing Target throws a
	''' NullReferenceException at the first assignment.
	''' </summary>
	Public Sub CopyValuesTo(ByRef Target As CommunicationResults)
		With Target
			.ID = Me.ID
			.CommunicationQueueID = Me.CommunicationQueueID
			.ctCommunicationDeliveryMethodID = Me.ctCommunicationDeliveryMethodID
			.CommunicationSentDate = Me.CommunicationSentDate
			.CommunicationResult = Me.CommunicationResult
			.Content = Me.Content
			.ServerName = Me.ServerName
			.PathName = Me.PathName
			.FileName = Me.FileName
			.SentTo = Me.SentTo
			.AutoDialerResponseDate = Me.AutoDialerResponseDate
			.AutoDialerResponse = Me.AutoDialerResponse
		End With
	End Sub
End Class
