' A clinic-hours time slot tied to a template and an optional weekday. ShallowCopy uses
' MemberwiseClone, so any reference-type members stay shared with the original.
Imports System.Runtime.Serialization

<DataContract()>
Public Class ClinicHoursTemplateTimeSlot

    Inherits TimespanModelBase

#Region " Persisted Properties "

    <DataMember()>
    Public Property ClinicHoursTemplateID As Integer

    <DataMember()>
    Public Property DayOfWeek As Integer?


#End Region

#Region " Public Methods "

    Public Function ShallowCopy() As ClinicHoursTemplateTimeSlot

        Return DirectCast(MemberwiseClone(), ClinicHoursTemplateTimeSlot)

    End Function

#End Region

End Class
