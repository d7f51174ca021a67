' Holds one link between a communication functional area and a template field, identified by their
' two IDs. It loads the links for an area through the appointment data service. CopyValuesTo
' transfers its ID and both keys onto another instance.
Imports System.ComponentModel.DataAnnotations

<Serializable(), Runtime.Serialization.DataContract()>
Public Class CommunicationFunctionalAreaToCommunicationTemplateFields
	Inherits ModelBase


	<System.Runtime.Serialization.DataMember()>
	Public Property CommunicationFunctionalAreaID As Integer


	<System.Runtime.Serialization.DataMember()>
	Public Property CommunicationTemplateFieldsID As Integer

	''' <summary>
	''' Returns the list that the appointment data service produces for the area ID. Nothing here
	''' filters or caches it.
	''' </summary>
	Public Shared Function GetCommunicationFunctionalAreaToCommunicationTemplateFieldsByFunctionalAreaID(_FunctionalAreaID As Integer) As List(Of CommunicationFunctionalAreaToCommunicationTemplateFields)
		Return DataServicesFactory.GetAppointmentDataService().GetCommunicationFunctionalAreaToCommunicationTemplateFieldsByFunctionalAreaID(_FunctionalAreaID)
	End Function

	Public Sub CopyValuesTo(ByRef Target As CommunicationFunctionalAreaToCommunicationTemplateFields)
		With Target
			.ID = Me.ID
			.CommunicationFunctionalAreaID = Me.CommunicationFunctionalAreaID
			.CommunicationTemplateFieldsID = Me.CommunicationTemplateFieldsID
		End With
	End Sub
End Class
