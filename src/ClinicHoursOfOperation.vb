' Holds one calendar date's operating hours as a list of time slots, empty when new.
Imports System.Runtime.Serialization

<DataContract>
Public Class ClinicHoursOfOperation
    Inherits Model.ModelBase

    Public Sub New()
        OperatingHours = New List(Of TimeSlot)
    End Sub
    <DataMember>
    Public Property CalendarDate As Date
    <DataMember>
    Public Property OperatingHours As List(Of TimeSlot)
End Class
