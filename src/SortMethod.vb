''' <summary>
''' Names the fields a list can be sorted by, numbered 0 through 4.
''' </summary>
Public Enum SortMethod
    WicID
    ParticipantID
    LastName
    FirstName
    MiddleName
End Enum
