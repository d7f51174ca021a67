' Holds average appointment, wait and service times together with the clinic, local agency and
' appointment type they belong to. The appointment average and the agency and appointment type IDs
' are nullable and may be empty.
Imports System.Runtime.Serialization
Public Class WorkflowStatistics
    <DataMember()>
    Public Property AverageTotalAppointmentTime As Double?
    <DataMember()>
    Public Property AverageTotalWaitTime As Double
    <DataMember()>
    Public Property AverageTotalServiceTime As Double

    <DataMember()>
    Public Property ClinicID As Integer
    <DataMember()>
    Public Property ClinicName As String

    <DataMember()>
    Public Property LocalAgencyName As String
    <DataMember()>
    Public Property LocalAgencyID As Integer?

    <DataMember()>
    Public Property AppointmentTypeName As String
    <DataMember()>
    Public Property AppointmentTypeID As Integer?

End Class
