''' <summary>
''' Kinds of year, numbered Federal 1, State 2, Calendar 3 and Agency 4.
''' </summary>
Public Enum YearTypeEnum
    Federal = 1
    State
    Calendar
    Agency
End Enum
