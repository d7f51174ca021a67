''' <summary>
''' Property bags with no behavior: filters for searching telehealth users, the shape of an
''' exception log row that the context exposes as a set, and an appointment paired with its update
''' timestamps.
''' </summary>
Public Class TelehealthUserSearchCriteria
    Public Property FamilyWicID As String
    Public Property UserName As String
    Public Property FirstName As String
    Public Property LastName As String
    Public Property ActiveUsersOnly As Boolean
    Public Property ClinicIDList As List(Of Integer)
End Class
Public Class THExceptionLog
    Public Property id As Integer
    Public Property timestamp As DateTime
    Public Property level As String
    Public Property logger As String
    Public Property message As String
    Public Property userid As String
    Public Property exception As String
    Public Property stacktrace As String
    Public Property description As String
    ''' <summary>
    ''' Nullable, so a log entry can leave out its family, individual or appointment.
    ''' </summary>
    Public Property familyid As Integer?
    Public Property individualid As Integer?
    Public Property appointmentid As Integer?
End Class
Public Class TelehealthAppointment
    Public Property Appointment As Appointment
    Public Property LastUpdatedDate As DateTime
    ''' <summary>
    ''' Nullable, so "no value" differs from a date, unlike LastUpdatedDate, which defaults to
    ''' DateTime.MinValue.
    ''' </summary>
    Public Property XRDSLastUpdatedDateTime As DateTime?
    Public Property AppointmentID As Integer
End Class
