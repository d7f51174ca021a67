' Describes a communication type: its functional area, optional appointment type and clinic, name,
' template and queue manager IDs, and whether the template manager may change. Shared functions
' look types up by clinic, local agency, state agency, appointment type or ID, and delete or save
' them. Each of these calls goes through the appointment data service.
Imports System.ComponentModel.DataAnnotations

<Serializable(), Runtime.Serialization.DataContract()>
Public Class CommunicationType
    Inherits ModelBase

    <System.Runtime.Serialization.DataMember()>
    Public Property CommunicationFunctionalAreaID As Integer

    ''' <summary>
    ''' Nullable, so a type need not be linked to an appointment type or a clinic.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Property AppointmentTypeID As Integer?

    <System.Runtime.Serialization.DataMember()>
    Public Property Name As String

    <System.Runtime.Serialization.DataMember()>
    Public Property ClinicID As Integer?

    <System.Runtime.Serialization.DataMember()>
    Public Property TemplateManagerID As Integer

    <System.Runtime.Serialization.DataMember()>
    Public Property QueueManagerID As Integer

    <System.Runtime.Serialization.DataMember()>
    Public Property CanChangeTemplateManager As Boolean

    Public Shared Function GetCommunicationTypeByClinicID(ClinicID As Integer) As List(Of CommunicationType)
        Return DataServicesFactory.GetAppointmentDataService().GetCommunicationTypeByClinicID(ClinicID)
    End Function

    Public Shared Function GetCommunicationTypeByLocalAgencyID(LocalAgencyID As Integer) As List(Of CommunicationType)
        Return DataServicesFactory.GetAppointmentDataService().GetCommunicationTypeByLocalAgencyID(LocalAgencyID)
    End Function

    Public Shared Function GetCommunicationTypeByStateAgencyID(StateAgencyID As Integer) As List(Of CommunicationType)
        Return DataServicesFactory.GetAppointmentDataService().GetCommunicationTypeByStateAgencyID(StateAgencyID)
    End Function

    ''' <summary>
    ''' Returns a single type for the appointment type, while the scope lookups return lists.
    ''' </summary>
    Public Shared Function GetCommunicationTypeByAppointmentTypeID(AppointmentTypeID As Integer) As CommunicationType
        Return DataServicesFactory.GetAppointmentDataService().GetCommunicationTypeByAppointmentTypeID(AppointmentTypeID)
    End Function

	Public Shared Function GetCommunicationTypeByID(CommunicationTypeID As Integer) As CommunicationType
		Return DataServicesFactory.GetAppointmentDataService().GetCommunicationTypeByID(CommunicationTypeID)
	End Function

	''' <summary>
	''' Returns the data service's Boolean as it comes; this class does not check the outcome.
	''' </summary>
	Public Shared Function DeleteCommunicationType(CommunicationType As CommunicationType) As Boolean
        Return DataServicesFactory.GetAppointmentDataService().DeleteCommunicationType(CommunicationType)
    End Function

    ''' <summary>
    ''' Returns the integer that the data service gives back for the add or update, without altering
    ''' it.
    ''' </summary>
    Public Shared Function AddOrUpdateCommunicationType(CommunicationType As CommunicationType) As Integer
        Dim _CommunicationTypeID = DataServicesFactory.GetAppointmentDataService().AddOrUpdateCommunicationType(CommunicationType)
        Return _CommunicationTypeID
    End Function

    ''' <summary>
    ''' Copies the ID and all seven properties onto Target, with the nullable AppointmentTypeID and
    ''' ClinicID kept as they stand. A Nothing Target throws on the first assignment.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef Target As CommunicationType)
        With Target
            .ID = Me.ID
            .CommunicationFunctionalAreaID = Me.CommunicationFunctionalAreaID
            .AppointmentTypeID = Me.AppointmentTypeID
            .Name = Me.Name
            .ClinicID = Me.ClinicID
            .TemplateManagerID = Me.TemplateManagerID
            .QueueManagerID = Me.QueueManagerID
            .CanChangeTemplateManager = Me.CanChangeTemplateManager
        End With
    End Sub
End Class
