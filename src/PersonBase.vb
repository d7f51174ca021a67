''' <summary>
''' A person record as a duplicate check compares it (DuplicateHistoryItem.ConflictingPerson).
''' </summary>
Public Class PersonBase
    Inherits ModelBase
End Class
