' Carries one row of a clinic workflow report for a single appointment. It holds the clinic,
' family, individual and appointment type, the check-in, start and check-out times, and the total
' appointment, wait and service times as doubles. Start and check-out times, like the individual,
' may be absent.
Imports System.Runtime.Serialization

Public Class WorkFlowReport
    Inherits ModelBase

#Region " Properties "

    <DataMember>
    Public Property CheckInDateTime As DateTime

    <DataMember>
    Public Property CheckOutDateTime As Nullable(Of DateTime)

    <DataMember>
    Public Property StartTime As Nullable(Of DateTime)

    <DataMember>
    Public Property ClinicID As Integer
    <DataMember>
    Public Property FamilyID As Integer

    <DataMember>
    Public Property FamilyName As String

    <DataMember>
    Public Property IndividualName As String

    <DataMember>
    Public Property AppointmentID As Integer

    <DataMember>
    Public Property IndividualID As Nullable(Of Integer)

    <DataMember>
    Public Property AppointmentTypeID As Integer

    Public Property AppointmentTypeName As String

    <DataMember>
    Public Property TotalAppointmentTime As Double

    <DataMember>
    Public Property TotalWaitTime As Double

    <DataMember>
    Public Property TotalServiceTime As Double

#End Region

End Class
