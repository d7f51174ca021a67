Imports System.Runtime.Serialization
Imports Tormevo.Framework

''' <summary>
''' Holds one template import between a source clinic and a destination clinic, carrying two child
''' lists whose setters point each child back at this import. The constructor starts both lists
''' empty, but deserialization can leave either one Nothing. Loading and saving go straight through
''' the appointment data service from DataServicesFactory. This class keeps no state of its own
''' between those calls.
''' </summary>
<DataContract> Public Class AppointmentTemplateImport : Inherits ModelBase

    ''' <summary>
    ''' Stored on its own. Setting an ID does not change SourceClinic or DestinationClinic, and
    ''' setting those objects does not change the IDs.
    ''' </summary>
    <DataMember> Public Property SourceClinicID As Integer

    <DataMember> Public Property DestinationClinicID As Integer

    <DataMember> Public Property SourceClinic As Clinic
    <DataMember> Public Property DestinationClinic As Clinic

    ''' <summary>
    ''' Backing fields let each setter walk the new list and set back-references before anyone reads
    ''' it.
    ''' </summary>
    Private m_AppointmentTemplateImportTemplates As List(Of AppointmentTemplateImportTemplate)
    Private m_AppointmentTemplateImportAppointmentTypes As List(Of AppointmentTemplateImportAppointmentType)

    ''' <summary>
    ''' DataContractSerializer does not run this constructor, so after deserialization a list
    ''' absent from the data stays Nothing.
    ''' </summary>
    Public Sub New()
        m_AppointmentTemplateImportTemplates = New List(Of AppointmentTemplateImportTemplate)
        m_AppointmentTemplateImportAppointmentTypes = New List(Of AppointmentTemplateImportAppointmentType)
    End Sub

    <DataMember> Public Property AppointmentTemplateImportTemplates() As List(Of AppointmentTemplateImportTemplate)
        Get
            ' Items added to the returned list with Add get no back-reference. Only a whole list
            ' passed through the setter does.
            Return m_AppointmentTemplateImportTemplates
        End Get
        Set(value As List(Of AppointmentTemplateImportTemplate))
            m_AppointmentTemplateImportTemplates = value
            ' Points every child back to this import. A Nothing list is stored as is, and the
            ' getter then returns Nothing.
            If m_AppointmentTemplateImportTemplates IsNot Nothing Then
                For Each _ImportTemplate In m_AppointmentTemplateImportTemplates
                    ' A list of three templates leaves all three pointing at Me. Children of the
                    ' replaced list keep their old reference to this import.
                    _ImportTemplate.AppointmentTemplateImport = Me
                Next
            End If
        End Set
    End Property

    <DataMember> Public Property AppointmentTemplateImportAppointmentTypes() As List(Of AppointmentTemplateImportAppointmentType)
        Get
            Return m_AppointmentTemplateImportAppointmentTypes
        End Get
        Set(value As List(Of AppointmentTemplateImportAppointmentType))
            m_AppointmentTemplateImportAppointmentTypes = value
            ' Same back-reference rule for the appointment types.
            If m_AppointmentTemplateImportAppointmentTypes IsNot Nothing Then
                For Each _ImportAptType In m_AppointmentTemplateImportAppointmentTypes
                    _ImportAptType.AppointmentTemplateImport = Me
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Uses only its arguments. None of this instance's properties are passed to the data
    ''' service.
    ''' </summary>
    Public Function SaveAppointmentTemplateImport(SourceClinicID As Integer, DestinationClinicID As Integer, SelectedTemplatedIDs As List(Of Integer), SelectedAssetIDs As List(Of Integer), SelectedResourceBasedIDs As List(Of Integer), SelectedNumberBasedIDs As List(Of Integer), SelectedNEClassIDs As List(Of Integer), SelectedSystemDefinedAppointmentTypeIDs As List(Of Integer), SelectedUserDefinedAppointmentTypes As List(Of Integer), SelectedMappingAppointmentIDs As List(Of Tuple(Of Integer, Nullable(Of Integer), String))) As Boolean
        ' Returns the data service's Boolean unchanged. Each mapping tuple carries an Integer, an
        ' Integer that may be Nothing, and a String.
        Return DataServicesFactory.GetAppointmentDataService().SaveAppointmentTemplateImport(SourceClinicID, DestinationClinicID, SelectedTemplatedIDs, SelectedAssetIDs, SelectedResourceBasedIDs, SelectedNumberBasedIDs, SelectedNEClassIDs, SelectedSystemDefinedAppointmentTypeIDs, SelectedUserDefinedAppointmentTypes, SelectedMappingAppointmentIDs)
    End Function

    ''' <summary>
    ''' Returns a list for one source and destination pair, not a single import.
    ''' </summary>
    Public Shared Function GetAppointmentTemplateImport(SourceClinicID As Integer, DestinationClinicID As Integer) As List(Of AppointmentTemplateImport)
        Return DataServicesFactory.GetAppointmentDataService().GetAppointmentTemplateImport(SourceClinicID, DestinationClinicID)
    End Function

    Public Shared Function GetTemplatesImported(ClinicID As Integer) As List(Of AppointmentTemplateImport)
        ' Filters by one clinic ID, not by a source and destination pair.
        Return DataServicesFactory.GetAppointmentDataService().GetTemplatesImported(ClinicID)
    End Function
End Class
