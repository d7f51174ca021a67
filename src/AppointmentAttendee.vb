' Data-contract record of an attendee's name, mail ID and role; only the three DataMember
' properties are serialized.
Imports System.Runtime.Serialization

<DataContract>
Public Class AppointmentAttendee
    <DataMember>
    Public Property Name As String

    <DataMember>
    Public Property MailId As String

    <DataMember>
    Public Property Role As AppointmentAttendeeRole
End Class
