' Holds appointment summaries for a date, one per local agency with its clinics' counts. They are
' fetched through the security data service from DataServicesFactory, and the shared methods only
' delegate to that service with no logic of their own.
Imports System.Runtime.Serialization
<DataContract()>
Public Class LocalAgencyFamilyWorkflow

#Region " Properties "
    <DataMember()>
    Property LocalAgencyID As Integer
    <DataMember()>
    Property LocalAgencyName As String
    <DataMember()>
    Property ClinicSummaries As List(Of ClinicAppointmentSummary)
#End Region
#Region " Methods "
    ''' <summary>
    ''' Looks up local agency workflows for a state agency and an appointment date.
    ''' </summary>
    Public Shared Function GetByStateIDAndDate(ByVal stateAgencyID As Integer, ByVal appointmentDate As Date) As List(Of LocalAgencyFamilyWorkflow)
        Return (DataServicesFactory.GetSecurityDataservice.GetLocalAgencyFamilyWorkflowsByStateID(stateAgencyID, appointmentDate))
    End Function
#End Region
End Class

<DataContract()>
Public Class ClinicAppointmentSummary

#Region " Properties "
    <DataMember()>
    Property ClinicID As Integer
    <DataMember()>
    Property ClinicName As String
    ''' <summary>
    ''' Integer counts for the clinic: total appointments, and how many are checked in, in progress
    ''' or completed.
    ''' </summary>
    <DataMember()>
    Property Appointments As Integer
    <DataMember()>
    Property CheckedIn As Integer
    <DataMember()>
    Property InProgress As Integer
    <DataMember()>
    Property Completed As Integer
#End Region
#Region " Methods "
    Public Shared Function GetByClinicID(ByVal clinicID As Integer, ByVal appointmentDate As Date) As ClinicAppointmentSummary
        Return (DataServicesFactory.GetSecurityDataservice.GetClinicAppointmentSummaryByClinicID(clinicID, appointmentDate))
    End Function
#End Region
End Class
