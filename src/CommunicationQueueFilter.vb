' Carries query criteria through data-contract serialization. Each property is marked DataMember,
' so each one is included when the object is serialized.
Imports System.Runtime.Serialization

<DataContract()>
Public Class CommunicationQueueFilter

    <DataMember()>
    Public Property UsingAppointmentFilter As Boolean
    <DataMember()>
    Public Property UsingFamilyFilter As Boolean
    ''' <summary>
    ''' The dates are nullable, so either may be absent. The Integer IDs read as 0 when they are not
    ''' set.
    ''' </summary>
    <DataMember()>
    Public Property StartDate As Date?
    <DataMember()>
    Public Property EndDate As Date?
    <DataMember()>
    Public Property AppointmentTypeID As Integer
    <DataMember()>
    Public Property AppointmentStatusID As Integer
    <DataMember()>
    Public Property FamilyWicID As String
    <DataMember()>
    Public Property LastName As String

End Class
