' Describes a template field by name and navigation-module ID, and lists fields through the
' appointment data service.
Imports System.ComponentModel.DataAnnotations
Imports Tormevo.Common.Configuration

<Serializable(), Runtime.Serialization.DataContract()>
Public Class CommunicationTemplateFields
	Inherits ModelBase


	<System.Runtime.Serialization.DataMember()>
	Public Property Name As String


	<System.Runtime.Serialization.DataMember()>
	Public Property ctNavModuleID As Integer

	''' <summary>
	''' Two separate data-service queries back the all-fields list and the plain list. This class
	''' adds no filtering, so any difference between the two lists comes from the service.
	''' </summary>
	Public Shared Function GetAllCommunicationTemplateFields() As List(Of CommunicationTemplateFields)
		Return DataServicesFactory.GetAppointmentDataService().GetAllCommunicationTemplateFields()
	End Function

	Public Shared Function GetCommunicationTemplateFields() As List(Of CommunicationTemplateFields)
		Return DataServicesFactory.GetAppointmentDataService().GetCommunicationTemplateFields()
	End Function

	Public Sub CopyValuesTo(ByRef Target As CommunicationTemplateFields)
		With Target
			.ID = Me.ID
			.Name = Me.Name
			.ctNavModuleID = Me.ctNavModuleID
		End With
	End Sub
End Class
