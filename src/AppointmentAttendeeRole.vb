''' <summary>
''' An attendee's part in an exported appointment; ICSAttendee writes it as the iCalendar ROLE.
''' </summary>
Public Enum AppointmentAttendeeRole
    RequiredParticipant = 0
    Chair = 1
    OptionalParticipant = 2
    NonParticipant = 3
End Enum
