''' <summary>
''' Pairs an appointment ID with the text of its meeting link.
''' </summary>
Public Class TelehealthMeetingLink
    Inherits ModelBase

    Public Property AppointmentID As Integer
    Public Property MeetingLink As String

End Class
