' Describes a communication template: its type, enum ID, optional clinic, local agency and state
' agency scope, subject, delivery method and optional appointment status. The shared functions
' fetch, list and save templates, their per-language content records and the field headers. Each
' one forwards its arguments to a data service that it gets from the factory on every call. Nearly
' all of them use the appointment data service, but the financial lookup uses the finance data
' service. Content lives in separate CommunicationTemplateContent records keyed by template ID and
' language ID.
Imports System.ComponentModel.DataAnnotations
Imports Tormevo.Common.Configuration

<Serializable(), Runtime.Serialization.DataContract()>
Public Class CommunicationTemplate
	Inherits ModelBase


	<System.Runtime.Serialization.DataMember()>
	Public Property CommunicationTypeID As Integer


	<System.Runtime.Serialization.DataMember()>
	Public Property TemplateEnumID As Integer


	''' <summary>
	''' The three scope IDs are nullable, so a template need not be tied to a clinic, local agency
	''' or state agency.
	''' </summary>
	<System.Runtime.Serialization.DataMember()>
	Public Property ClinicID As Integer?


	<System.Runtime.Serialization.DataMember()>
	Public Property LocalAgencyID As Integer?


	<System.Runtime.Serialization.DataMember()>
	Public Property StateAgencyID As Integer?


	<System.Runtime.Serialization.DataMember()>
	Public Property Subject As String


	<System.Runtime.Serialization.DataMember()>
	Public Property ctCommunicationDeliveryMethodID As Integer


	''' <summary>
	''' Nullable, so a template may carry no appointment status.
	''' </summary>
	<System.Runtime.Serialization.DataMember()>
	Public Property ctAppointmentStatusID As Integer?

	Public Shared Function GetCommunicationTemplateByID(_CommunicationTemplateID As Integer) As CommunicationTemplate
		Return DataServicesFactory.GetAppointmentDataService().GetCommunicationTemplateByID(_CommunicationTemplateID)
	End Function

	''' <summary>
	''' Filters by both the enum ID and the communication type ID, and passes both straight through.
	''' </summary>
	Public Shared Function GetCommunicationTemplatesByTemplateEnumID(_TemplateEnumID As Integer, CommunicationTypeID As Integer) As List(Of CommunicationTemplate)
		Return DataServicesFactory.GetAppointmentDataService().GetCommunicationTemplatesByTemplateEnumID(_TemplateEnumID, CommunicationTypeID)
	End Function

	Public Shared Function GetCommunicationTemplatesByCommunicationType(CommunicationTypeID As Integer) As List(Of CommunicationTemplate)
		Return DataServicesFactory.GetAppointmentDataService().GetCommunicationTemplatesByCommunicationType(CommunicationTypeID)
	End Function


	''' <summary>
	''' Saves the template together with one content record in a single data-service call, and
	''' returns the integer that call yields.
	''' </summary>
	Public Shared Function AddOrUpdateCommunicationTemplate(_CommunicationTemplate As CommunicationTemplate, _CommunicationTemplateContent As CommunicationTemplateContent) As Integer
		Return DataServicesFactory.GetAppointmentDataService().AddOrUpdateCommunicationTemplate(_CommunicationTemplate, _CommunicationTemplateContent)
	End Function

	''' <summary>
	''' The singular and plural lookups by permission code call separate data-service methods; this
	''' one returns a single template.
	''' </summary>
	Public Shared Function GetCommunicationTemplateByAppPermissionCode(AppPermissionCode As Integer) As CommunicationTemplate
		Return DataServicesFactory.GetAppointmentDataService().GetCommunicationTemplateByAppPermissionCode(AppPermissionCode)
	End Function

	Public Shared Function GetCommunicationTemplatesByAppPermissionCode(AppPermissionCode As Integer) As List(Of CommunicationTemplate)
		Return DataServicesFactory.GetAppointmentDataService().GetCommunicationTemplatesByAppPermissionCode(AppPermissionCode)
	End Function

	''' <summary>
	''' Goes to the finance data service's GetCommunicationTypeByCommunicationTemplateType. It
	''' matches on the template type and communication type names as strings rather than on IDs.
	''' </summary>
	Public Shared Function GetFinancialCommunicationTemplateByCommunicationTemplateType(CommunicationTemplateType As String, CommunicationTypeName As String) As CommunicationTemplate
		Return DataServicesFactory.GetFinanceDataService().GetCommunicationTypeByCommunicationTemplateType(CommunicationTemplateType, CommunicationTypeName)
	End Function

	''' <summary>
	''' Returns the content for one template in one language, identified by the language ID and the
	''' template ID, in that order.
	''' </summary>
	Public Shared Function GetCommunicationTemplateContentByLanguageID(_lkLanguageReadID As Integer, _CommunicationTemplateID As Integer) As CommunicationTemplateContent
		Return DataServicesFactory.GetAppointmentDataService().GetCommunicationTemplateContentByLanguageID(_lkLanguageReadID, _CommunicationTemplateID)
	End Function

	Public Shared Function GetCommunicationTemplateContentList(_CommunicationTemplateID As Integer) As List(Of CommunicationTemplateContent)
		Return (DataServicesFactory.GetAppointmentDataService().GetCommunicationTemplateContentList(_CommunicationTemplateID))
	End Function

	''' <summary>
	''' Omitted LocalAgencyID and ClinicID reach the data service as 0, not as Nothing. For example,
	''' a call with only type 3 and state agency 7 forwards (3, 7, 0, 0).
	''' </summary>
	Public Shared Function GetCommunicationTemplatesForStateAgencyByCommunicationType(CommunicationTypeID As Integer, StateAgencyID As Integer, Optional LocalAgencyID As Integer = 0, Optional ClinicID As Integer = 0) As List(Of CommunicationTemplate)
		Return DataServicesFactory.GetAppointmentDataService().GetCommunicationTemplatesForStateAgencyByCommunicationType(CommunicationTypeID, StateAgencyID, LocalAgencyID, ClinicID)
	End Function

	''' <summary>
	''' Uses the same defaulting: an omitted ClinicID is forwarded as 0.
	''' </summary>
	Public Shared Function GetCommunicationTemplatesForLocalAgencyByCommunicationType(CommunicationTypeID As Integer, LocalAgencyID As Integer, Optional ClinicID As Integer = 0) As List(Of CommunicationTemplate)
		Return DataServicesFactory.GetAppointmentDataService().GetCommunicationTemplatesForLocalAgencyByCommunicationType(CommunicationTypeID, LocalAgencyID, ClinicID)
	End Function

	Public Shared Function GetCommunicationTemplatesForClinicByCommunicationType(CommunicationTypeID As Integer, ClinicID As Integer) As List(Of CommunicationTemplate)
		Return DataServicesFactory.GetAppointmentDataService().GetCommunicationTemplatesForClinicByCommunicationType(CommunicationTypeID, ClinicID)
	End Function

	''' <summary>
	''' Passes the selected location as a LocationContext and leaves it to the data service to
	''' resolve which level it refers to.
	''' </summary>
	Public Shared Function GetCommunicationTemplatesByLocationContext(CommunicationTypeID As Integer, SelectedLocation As LocationContext) As List(Of CommunicationTemplate)
		Return DataServicesFactory.GetAppointmentDataService().GetCommunicationTemplatesByLocationContext(CommunicationTypeID, SelectedLocation)
	End Function

	Public Shared Function GetCommunicationTemplateFieldHeaders() As List(Of CommunicationTemplateFieldHeader)
		Return DataServicesFactory.GetAppointmentDataService().GetCommunicationTemplateFieldHeaders()
	End Function

	''' <summary>
	''' Copies the ID and all eight properties onto Target, including the nullable scope and status
	''' IDs as they stand. A Nothing Target throws on the first assignment.
	''' </summary>
	Public Sub CopyValuesTo(ByRef Target As CommunicationTemplate)
		With Target
			.ID = Me.ID
			.CommunicationTypeID = Me.CommunicationTypeID
			.TemplateEnumID = Me.TemplateEnumID
			.ClinicID = Me.ClinicID
			.LocalAgencyID = Me.LocalAgencyID
			.StateAgencyID = Me.StateAgencyID
			.Subject = Me.Subject
			.ctCommunicationDeliveryMethodID = Me.ctCommunicationDeliveryMethodID
			.ctAppointmentStatusID = Me.ctAppointmentStatusID
		End With
	End Sub
End Class
