''' <summary>
''' An entity that has a reminder task of a fixed task type.
''' </summary>
Public Interface IReminderTask
    Property ReminderTask As ReminderAlertTask
    ReadOnly Property TaskTypeID As Integer
End Interface
